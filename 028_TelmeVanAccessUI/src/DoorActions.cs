/*
 * A door-specific actions panel that extends the inherited reader actions UI with a mask tab
 * holding two mask controls, one for held-open and one for forced-open. When a door is supplied,
 * each control's execute button is wired to a click handler. The handler prepares the command,
 * sends that control's Mask with the reader's ScpId and MercuryIndex through _Asi, and passes the
 * boolean result to FinalizeCommandExecution. Any exception on that path goes to the application
 * exception handler, and then HandleCommandExecutionError runs. Dispose unhooks the two click
 * handlers.
 */
#region Using Directives

using System;
using System.Xml.Linq;
using System.Drawing;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Collections.Generic;
using System.Windows.Forms;

using TelmeVan.Access;
using TelmeVan.Common;
using TelmeVan.Core.Common;
using TelmeVan.Access.Common;
using TelmeVan.BusinessObject;
using AccessUI.BasePage;

#endregion // Using Directives

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// DoorActions
    /// </summary>
    /// <remarks>
    /// 
    /// <para>Implements user interface for door actions, including the held open and forced open mask commands</para>
    /// 
    /// </remarks>
    public class DoorActions : ACRActions
    {
        #region Private Declarations

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TabPage _TabPageMask;

        /// <summary>
        /// Mask control whose Mask value and execute button drive the held-open command; the
        /// designer sets its starting Mask to 1.
        /// </summary>
        protected AccessUI.Controls.ActionMaskControl _ActionMaskHeldOpen;
        protected AccessUI.Controls.ActionMaskControl _ActionMaskForcedOpen;
        /// <summary>
        /// Help provider whose HelpNamespace the door constructor points at a culture-specific help
        /// file.
        /// </summary>
        protected System.Windows.Forms.HelpProvider _helpProvider;

        #endregion // Private Declarations

        #region Construction and Cleanup

        /// <summary>
        /// Default constructor
        /// </summary>
        public DoorActions()
        {
            // Only the door constructor below wires the execute buttons; this constructor and the
            // methods-only one just build the layout.
            InitializeComponent();
        }

        /// <summary>
        /// Parameter based constuctor
        /// </summary>
        /// <param name="methods">Interface for the main form access methods</param>
        public DoorActions(IMainFormAccessMethods methods)
            : base(methods)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Door action constructor
        /// </summary>
        /// <param name="door">Door object the actions are executed for</param>
        /// <param name="methods">Interface for the main form access methods</param>
        [Localizable(false)]
        public DoorActions(Door door, IMainFormAccessMethods methods)
            : base(door, methods)
        {
            InitializeComponent();

            // Registers the mask controls' execute buttons in the inherited _ExecuteButtons list.
            _ExecuteButtons.Add(this._ActionMaskForcedOpen.ButtonExecute);
            _ExecuteButtons.Add(this._ActionMaskHeldOpen.ButtonExecute);

            _ActionMaskForcedOpen.ButtonExecute.Click += new EventHandler(_ButtonForcedOpen_Click);
            _ActionMaskHeldOpen.ButtonExecute.Click += new EventHandler(_ButtonHeldOpen_Click);

            //move the status tab to the end
            _TabControlActions.TabPages.Remove(this._TabPageStatus);
            // Removing and re-adding puts the status tab after the mask tab that
            // InitializeComponent added, so it becomes the last tab.
            _TabControlActions.TabPages.Add(this._TabPageStatus);

            // Builds the help path from the startup folder and the current UI culture name, so a
            // culture named en-US gives a file under StartupPath\en-US.
            this._helpProvider.HelpNamespace =
                Application.StartupPath +
                "\\" +
                System.Threading.Thread.CurrentThread.CurrentUICulture.Name +
                "\\IDentiHelp.chm";
        }

        #endregion // Construction and Cleanup

        #region Virtual Methods

        /// <summary>
        /// Execute held open mask control command
        /// </summary>
        protected virtual bool ExecuteHeldOpenMaskControlCommand()
        {
            // The reader's ScpId and MercuryIndex are narrowed to Int16. A value outside that
            // range, such as 40000, makes Convert.ToInt16 throw OverflowException, which the click
            // handler catches. The method is virtual so a subclass can send a different command.
            bool X = _Asi.AcrHeldOpenMaskControlCommand
            (
                Convert.ToInt16(this._AccessControlReader.ScpId),
                Convert.ToInt16(this._AccessControlReader.MercuryIndex),
                _ActionMaskHeldOpen.Mask,
                _ResultHandler
            );
            return X;
        }

        /// <summary>
        /// Execute forced open mask control command
        /// </summary>
        protected virtual bool ExecuteForcedOpenMaskControlCommand()
        {
            // Uses the same conversion and overflow rule as the held-open command, but sends the
            // forced-open control's Mask.
            bool X = _Asi.AcrForcedOpenMaskControlCommand
            (
                Convert.ToInt16(this._AccessControlReader.ScpId),
                Convert.ToInt16(this._AccessControlReader.MercuryIndex),
                _ActionMaskForcedOpen.Mask,
                _ResultHandler
            );
            return X;
        }

        #endregion // Virtual Methods

        #region Initializers

        /// <summary>
        /// Initialize the acr type
        /// </summary>
        protected override void InitializeAcrType()
        {
            // Overrides the base hook to initialize the momentary-unlock control for this reader's
            // AcrId, with false as its second argument.
            _ActionMomentaryUnlock.InitializeControl(
                this._AccessControlReader.AcrId, false
                );
        }

        #endregion // Initializers

        #region Events

        /// <summary>
        /// Held open button click event handler
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected void _ButtonHeldOpen_Click(object sender, System.EventArgs e)
        {
            try
            {
                // Preparation runs before the command is sent; the command's boolean result then
                // goes to FinalizeCommandExecution.
                PrepareCommandExecution();

                bool X = ExecuteHeldOpenMaskControlCommand();

                FinalizeCommandExecution(X);
            }
            catch (Exception Ex)
            {
                // Reports the exception first and then lets the base run its error path, so a
                // failed conversion or send does not escape the event.
                AppContext.One.ExHandler.Handle(Ex);
                HandleCommandExecutionError();
            }
        }

        /// <summary>
        /// Forced open button click event handler
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected void _ButtonForcedOpen_Click(object sender, System.EventArgs e)
        {
            try
            {
                PrepareCommandExecution();

                // Same prepare, execute and finalize sequence as the held-open handler, using the
                // forced-open mask.
                bool X = ExecuteForcedOpenMaskControlCommand();

                FinalizeCommandExecution(X);
            }
            catch (Exception Ex)
            {
                AppContext.One.ExHandler.Handle(Ex);
                HandleCommandExecutionError();
            }
        }

        #endregion // Events

        #region Cleanup

        /// <summary>
        /// Clean up any resources in use
        /// </summary>
        /// <param name="disposing">Set to release unmanaged and managed resources</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only when called through Dispose(), not from a
            // finalizer.
            if (disposing)
                if (components != null)
                    components.Dispose();

            if (disposing)
            {
                // Removing a new delegate for the same method and instance unsubscribes the
                // handler added in the door constructor. With the other constructors it was never
                // added, and the removal does nothing.
                _ActionMaskForcedOpen.ButtonExecute.Click -= new EventHandler(_ButtonForcedOpen_Click);
                _ActionMaskHeldOpen.ButtonExecute.Click -= new EventHandler(_ButtonHeldOpen_Click);
            }

            // Base disposal runs last, after this class has released its own resources.
            base.Dispose(disposing);
        }

        #endregion // Cleanup

        #region Designer Generated Code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DoorActions));
            this._TabPageMask = new System.Windows.Forms.TabPage();
            this._ActionMaskHeldOpen = new TelmeVan.AccessUI.Controls.ActionMaskControl();
            this._ActionMaskForcedOpen = new TelmeVan.AccessUI.Controls.ActionMaskControl();
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabPageAcr.SuspendLayout();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this._TabPageMask.SuspendLayout();
            this.SuspendLayout();
            // 
            // _LabelAcrName
            // 
            resources.ApplyResources(this._LabelAcrName, "_LabelAcrName");
            this._helpProvider.SetHelpKeyword(this._LabelAcrName, resources.GetString("_LabelAcrName.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelAcrName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAcrName.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelAcrName, resources.GetString("_LabelAcrName.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelAcrName, ((bool)(resources.GetObject("_LabelAcrName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelAcrName, resources.GetString("_LabelAcrName.ToolTip"));
            // 
            // _TabPageAcr
            // 
            resources.ApplyResources(this._TabPageAcr, "_TabPageAcr");
            this._helpProvider.SetHelpKeyword(this._TabPageAcr, resources.GetString("_TabPageAcr.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageAcr, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageAcr.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageAcr, resources.GetString("_TabPageAcr.HelpString"));
            this._helpProvider.SetShowHelp(this._TabPageAcr, ((bool)(resources.GetObject("_TabPageAcr.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageAcr, resources.GetString("_TabPageAcr.ToolTip"));
            // 
            // _ActionLookupLedMode
            // 
            resources.ApplyResources(this._ActionLookupLedMode, "_ActionLookupLedMode");
            this._helpProvider.SetHelpKeyword(this._ActionLookupLedMode, resources.GetString("_ActionLookupLedMode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionLookupLedMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionLookupLedMode.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionLookupLedMode, resources.GetString("_ActionLookupLedMode.HelpString"));
            this._helpProvider.SetShowHelp(this._ActionLookupLedMode, ((bool)(resources.GetObject("_ActionLookupLedMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionLookupLedMode, resources.GetString("_ActionLookupLedMode.ToolTip"));
            // 
            // _ActionLookupAcrMode
            // 
            resources.ApplyResources(this._ActionLookupAcrMode, "_ActionLookupAcrMode");
            this._helpProvider.SetHelpKeyword(this._ActionLookupAcrMode, resources.GetString("_ActionLookupAcrMode.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionLookupAcrMode, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionLookupAcrMode.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionLookupAcrMode, resources.GetString("_ActionLookupAcrMode.HelpString"));
            this._helpProvider.SetShowHelp(this._ActionLookupAcrMode, ((bool)(resources.GetObject("_ActionLookupAcrMode.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionLookupAcrMode, resources.GetString("_ActionLookupAcrMode.ToolTip"));
            // 
            // _ActionMomentaryUnlock
            // 
            resources.ApplyResources(this._ActionMomentaryUnlock, "_ActionMomentaryUnlock");
            this._helpProvider.SetHelpKeyword(this._ActionMomentaryUnlock, resources.GetString("_ActionMomentaryUnlock.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionMomentaryUnlock, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionMomentaryUnlock.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionMomentaryUnlock, resources.GetString("_ActionMomentaryUnlock.HelpString"));
            this._helpProvider.SetShowHelp(this._ActionMomentaryUnlock, ((bool)(resources.GetObject("_ActionMomentaryUnlock.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionMomentaryUnlock, resources.GetString("_ActionMomentaryUnlock.ToolTip"));
            // 
            // _ChangeOfStateControl
            // 
            resources.ApplyResources(this._ChangeOfStateControl, "_ChangeOfStateControl");
            this._helpProvider.SetHelpKeyword(this._ChangeOfStateControl, resources.GetString("_ChangeOfStateControl.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ChangeOfStateControl, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ChangeOfStateControl.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ChangeOfStateControl, resources.GetString("_ChangeOfStateControl.HelpString"));
            this._helpProvider.SetShowHelp(this._ChangeOfStateControl, ((bool)(resources.GetObject("_ChangeOfStateControl.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ChangeOfStateControl, resources.GetString("_ChangeOfStateControl.ToolTip"));
            // 
            // _RadioButtonAccessPoint
            // 
            resources.ApplyResources(this._RadioButtonAccessPoint, "_RadioButtonAccessPoint");
            this._helpProvider.SetHelpKeyword(this._RadioButtonAccessPoint, resources.GetString("_RadioButtonAccessPoint.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonAccessPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonAccessPoint.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonAccessPoint, resources.GetString("_RadioButtonAccessPoint.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonAccessPoint, ((bool)(resources.GetObject("_RadioButtonAccessPoint.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonAccessPoint, resources.GetString("_RadioButtonAccessPoint.ToolTip"));
            // 
            // _RadioButtonRex0
            // 
            resources.ApplyResources(this._RadioButtonRex0, "_RadioButtonRex0");
            this._helpProvider.SetHelpKeyword(this._RadioButtonRex0, resources.GetString("_RadioButtonRex0.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonRex0, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonRex0.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonRex0, resources.GetString("_RadioButtonRex0.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonRex0, ((bool)(resources.GetObject("_RadioButtonRex0.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonRex0, resources.GetString("_RadioButtonRex0.ToolTip"));
            // 
            // _RadioButtonDoorStatus
            // 
            resources.ApplyResources(this._RadioButtonDoorStatus, "_RadioButtonDoorStatus");
            this._helpProvider.SetHelpKeyword(this._RadioButtonDoorStatus, resources.GetString("_RadioButtonDoorStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonDoorStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonDoorStatus.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonDoorStatus, resources.GetString("_RadioButtonDoorStatus.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonDoorStatus, ((bool)(resources.GetObject("_RadioButtonDoorStatus.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonDoorStatus, resources.GetString("_RadioButtonDoorStatus.ToolTip"));
            // 
            // _RadioButtonReaderTamper
            // 
            resources.ApplyResources(this._RadioButtonReaderTamper, "_RadioButtonReaderTamper");
            this._helpProvider.SetHelpKeyword(this._RadioButtonReaderTamper, resources.GetString("_RadioButtonReaderTamper.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonReaderTamper, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonReaderTamper.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonReaderTamper, resources.GetString("_RadioButtonReaderTamper.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonReaderTamper, ((bool)(resources.GetObject("_RadioButtonReaderTamper.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonReaderTamper, resources.GetString("_RadioButtonReaderTamper.ToolTip"));
            // 
            // _RadioButtonConfigFlags
            // 
            resources.ApplyResources(this._RadioButtonConfigFlags, "_RadioButtonConfigFlags");
            this._helpProvider.SetHelpKeyword(this._RadioButtonConfigFlags, resources.GetString("_RadioButtonConfigFlags.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonConfigFlags, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonConfigFlags.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonConfigFlags, resources.GetString("_RadioButtonConfigFlags.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonConfigFlags, ((bool)(resources.GetObject("_RadioButtonConfigFlags.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonConfigFlags, resources.GetString("_RadioButtonConfigFlags.ToolTip"));
            // 
            // _RadioButtonRex1
            // 
            resources.ApplyResources(this._RadioButtonRex1, "_RadioButtonRex1");
            this._helpProvider.SetHelpKeyword(this._RadioButtonRex1, resources.GetString("_RadioButtonRex1.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonRex1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonRex1.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonRex1, resources.GetString("_RadioButtonRex1.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonRex1, ((bool)(resources.GetObject("_RadioButtonRex1.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonRex1, resources.GetString("_RadioButtonRex1.ToolTip"));
            // 
            // _RadioButtonStrikeRelay
            // 
            resources.ApplyResources(this._RadioButtonStrikeRelay, "_RadioButtonStrikeRelay");
            this._helpProvider.SetHelpKeyword(this._RadioButtonStrikeRelay, resources.GetString("_RadioButtonStrikeRelay.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonStrikeRelay, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonStrikeRelay.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonStrikeRelay, resources.GetString("_RadioButtonStrikeRelay.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonStrikeRelay, ((bool)(resources.GetObject("_RadioButtonStrikeRelay.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonStrikeRelay, resources.GetString("_RadioButtonStrikeRelay.ToolTip"));
            // 
            // _RadioButtonAlternateReaderTamper
            // 
            resources.ApplyResources(this._RadioButtonAlternateReaderTamper, "_RadioButtonAlternateReaderTamper");
            this._helpProvider.SetHelpKeyword(this._RadioButtonAlternateReaderTamper, resources.GetString("_RadioButtonAlternateReaderTamper.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._RadioButtonAlternateReaderTamper, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_RadioButtonAlternateReaderTamper.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._RadioButtonAlternateReaderTamper, resources.GetString("_RadioButtonAlternateReaderTamper.HelpString"));
            this._helpProvider.SetShowHelp(this._RadioButtonAlternateReaderTamper, ((bool)(resources.GetObject("_RadioButtonAlternateReaderTamper.ShowHelp"))));
            this._ToolTip.SetToolTip(this._RadioButtonAlternateReaderTamper, resources.GetString("_RadioButtonAlternateReaderTamper.ToolTip"));
            // 
            // _AccessPointStatusControl
            // 
            resources.ApplyResources(this._AccessPointStatusControl, "_AccessPointStatusControl");
            this._helpProvider.SetHelpKeyword(this._AccessPointStatusControl, resources.GetString("_AccessPointStatusControl.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._AccessPointStatusControl, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_AccessPointStatusControl.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._AccessPointStatusControl, resources.GetString("_AccessPointStatusControl.HelpString"));
            this._helpProvider.SetShowHelp(this._AccessPointStatusControl, ((bool)(resources.GetObject("_AccessPointStatusControl.ShowHelp"))));
            this._ToolTip.SetToolTip(this._AccessPointStatusControl, resources.GetString("_AccessPointStatusControl.ToolTip"));
            // 
            // _AcrConfigFlagsControl
            // 
            resources.ApplyResources(this._AcrConfigFlagsControl, "_AcrConfigFlagsControl");
            this._helpProvider.SetHelpKeyword(this._AcrConfigFlagsControl, resources.GetString("_AcrConfigFlagsControl.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._AcrConfigFlagsControl, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_AcrConfigFlagsControl.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._AcrConfigFlagsControl, resources.GetString("_AcrConfigFlagsControl.HelpString"));
            this._helpProvider.SetShowHelp(this._AcrConfigFlagsControl, ((bool)(resources.GetObject("_AcrConfigFlagsControl.ShowHelp"))));
            this._ToolTip.SetToolTip(this._AcrConfigFlagsControl, resources.GetString("_AcrConfigFlagsControl.ToolTip"));
            // 
            // _ActionTemporaryLed
            // 
            resources.ApplyResources(this._ActionTemporaryLed, "_ActionTemporaryLed");
            this._helpProvider.SetHelpKeyword(this._ActionTemporaryLed, resources.GetString("_ActionTemporaryLed.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionTemporaryLed, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionTemporaryLed.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionTemporaryLed, resources.GetString("_ActionTemporaryLed.HelpString"));
            this._helpProvider.SetShowHelp(this._ActionTemporaryLed, ((bool)(resources.GetObject("_ActionTemporaryLed.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionTemporaryLed, resources.GetString("_ActionTemporaryLed.ToolTip"));
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this._helpProvider.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelInstructions, resources.GetString("_LabelInstructions.ToolTip"));
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this._helpProvider.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._LabelImage, resources.GetString("_LabelImage.HelpString"));
            this._helpProvider.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelImage, resources.GetString("_LabelImage.ToolTip"));
            // 
            // _TabControlActions
            // 
            resources.ApplyResources(this._TabControlActions, "_TabControlActions");
            this._TabControlActions.Controls.Add(this._TabPageMask);
            this._helpProvider.SetHelpKeyword(this._TabControlActions, resources.GetString("_TabControlActions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabControlActions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlActions.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabControlActions, resources.GetString("_TabControlActions.HelpString"));
            this._helpProvider.SetShowHelp(this._TabControlActions, ((bool)(resources.GetObject("_TabControlActions.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
            this._TabControlActions.Controls.SetChildIndex(this._TabPageMask, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageAcr, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
            // 
            // _TabPageStatus
            // 
            resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
            this._helpProvider.SetHelpKeyword(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageStatus.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpString"));
            this._helpProvider.SetShowHelp(this._TabPageStatus, ((bool)(resources.GetObject("_TabPageStatus.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageStatus, resources.GetString("_TabPageStatus.ToolTip"));
            // 
            // _ButtonUpdateStatus
            // 
            resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
            this._helpProvider.SetHelpKeyword(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonUpdateStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonUpdateStatus.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.HelpString"));
            this._helpProvider.SetShowHelp(this._ButtonUpdateStatus, ((bool)(resources.GetObject("_ButtonUpdateStatus.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.ToolTip"));
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this._helpProvider.SetHelpKeyword(this._ButtonClose, resources.GetString("_ButtonClose.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ButtonClose, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonClose.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ButtonClose, resources.GetString("_ButtonClose.HelpString"));
            this._helpProvider.SetShowHelp(this._ButtonClose, ((bool)(resources.GetObject("_ButtonClose.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ButtonClose, resources.GetString("_ButtonClose.ToolTip"));
            // 
            // _TabPageMask
            // 
            resources.ApplyResources(this._TabPageMask, "_TabPageMask");
            this._TabPageMask.BackColor = System.Drawing.Color.White;
            this._TabPageMask.Controls.Add(this._ActionMaskHeldOpen);
            this._TabPageMask.Controls.Add(this._ActionMaskForcedOpen);
            this._helpProvider.SetHelpKeyword(this._TabPageMask, resources.GetString("_TabPageMask.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabPageMask, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageMask.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabPageMask, resources.GetString("_TabPageMask.HelpString"));
            this._TabPageMask.Name = "_TabPageMask";
            this._helpProvider.SetShowHelp(this._TabPageMask, ((bool)(resources.GetObject("_TabPageMask.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageMask, resources.GetString("_TabPageMask.ToolTip"));
            this._TabPageMask.UseVisualStyleBackColor = true;
            // 
            // _ActionMaskHeldOpen
            // 
            resources.ApplyResources(this._ActionMaskHeldOpen, "_ActionMaskHeldOpen");
            this._ActionMaskHeldOpen.EnableAutoResize = false;
            this._helpProvider.SetHelpKeyword(this._ActionMaskHeldOpen, resources.GetString("_ActionMaskHeldOpen.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionMaskHeldOpen, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionMaskHeldOpen.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionMaskHeldOpen, resources.GetString("_ActionMaskHeldOpen.HelpString"));
            this._ActionMaskHeldOpen.Mask = ((short)(1));
            this._ActionMaskHeldOpen.Name = "_ActionMaskHeldOpen";
            this._ActionMaskHeldOpen.ShowExecuteButton = true;
            this._helpProvider.SetShowHelp(this._ActionMaskHeldOpen, ((bool)(resources.GetObject("_ActionMaskHeldOpen.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionMaskHeldOpen, resources.GetString("_ActionMaskHeldOpen.ToolTip"));
            // 
            // _ActionMaskForcedOpen
            // 
            resources.ApplyResources(this._ActionMaskForcedOpen, "_ActionMaskForcedOpen");
            this._ActionMaskForcedOpen.EnableAutoResize = false;
            this._helpProvider.SetHelpKeyword(this._ActionMaskForcedOpen, resources.GetString("_ActionMaskForcedOpen.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionMaskForcedOpen, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionMaskForcedOpen.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionMaskForcedOpen, resources.GetString("_ActionMaskForcedOpen.HelpString"));
            this._ActionMaskForcedOpen.Mask = ((short)(1));
            this._ActionMaskForcedOpen.Name = "_ActionMaskForcedOpen";
            this._ActionMaskForcedOpen.ShowExecuteButton = true;
            this._helpProvider.SetShowHelp(this._ActionMaskForcedOpen, ((bool)(resources.GetObject("_ActionMaskForcedOpen.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionMaskForcedOpen, resources.GetString("_ActionMaskForcedOpen.ToolTip"));
            // 
            // _helpProvider
            // 
            resources.ApplyResources(this._helpProvider, "_helpProvider");
            // 
            // DoorActions
            // 
            resources.ApplyResources(this, "$this");
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this._helpProvider.SetHelpString(this, resources.GetString("$this.HelpString"));
            this.Name = "DoorActions";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._TabPageAcr.ResumeLayout(false);
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            this._TabPageStatus.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this._TabPageMask.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion // Designer Generated Code

    } // class DoorActions

} // TelmeVan.AccessUI
