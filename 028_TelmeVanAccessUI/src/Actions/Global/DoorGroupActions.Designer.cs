namespace TelmeVan.AccessUI.Actions.Global
{
    partial class DoorGroupActions
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DoorGroupActions));
            this._TabPageAcr.SuspendLayout();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this.SuspendLayout();
            // 
            // _ActionMaskHeldOpen
            // 
            resources.ApplyResources(this._ActionMaskHeldOpen, "_ActionMaskHeldOpen");
            this._helpProvider.SetHelpKeyword(this._ActionMaskHeldOpen, resources.GetString("_ActionMaskHeldOpen.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionMaskHeldOpen, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionMaskHeldOpen.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionMaskHeldOpen, resources.GetString("_ActionMaskHeldOpen.HelpString"));
            this._helpProvider.SetShowHelp(this._ActionMaskHeldOpen, ((bool)(resources.GetObject("_ActionMaskHeldOpen.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionMaskHeldOpen, resources.GetString("_ActionMaskHeldOpen.ToolTip"));
            // 
            // _ActionMaskForcedOpen
            // 
            resources.ApplyResources(this._ActionMaskForcedOpen, "_ActionMaskForcedOpen");
            this._helpProvider.SetHelpKeyword(this._ActionMaskForcedOpen, resources.GetString("_ActionMaskForcedOpen.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._ActionMaskForcedOpen, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionMaskForcedOpen.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._ActionMaskForcedOpen, resources.GetString("_ActionMaskForcedOpen.HelpString"));
            this._helpProvider.SetShowHelp(this._ActionMaskForcedOpen, ((bool)(resources.GetObject("_ActionMaskForcedOpen.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionMaskForcedOpen, resources.GetString("_ActionMaskForcedOpen.ToolTip"));
            // 
            // _helpProvider
            // 
            resources.ApplyResources(this._helpProvider, "_helpProvider");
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
            this._helpProvider.SetHelpKeyword(this._TabControlActions, resources.GetString("_TabControlActions.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._TabControlActions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlActions.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._TabControlActions, resources.GetString("_TabControlActions.HelpString"));
            this._helpProvider.SetShowHelp(this._TabControlActions, ((bool)(resources.GetObject("_TabControlActions.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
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
            // DoorGroupActions
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this._helpProvider.SetHelpString(this, resources.GetString("$this.HelpString"));
            this.Name = "DoorGroupActions";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._TabPageAcr.ResumeLayout(false);
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            this._TabPageStatus.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

    }
}
