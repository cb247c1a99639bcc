/*
 * Shows a device's change-of-state code as a grid of captioned check boxes. Assigning Status
 * stores the code and calls CalcFaultCodes, which checks the boxes to match it. The code has two
 * parts. The bits under the SupervisoryFaultCodes mask are compared as one value against each
 * fault code, while Offline, Masked, EntryExitDelay, EntryDelay and NotAttached are each tested as
 * separate flag bits. InitializeComponent applies the placement and text of every box and label
 * from the resource file and starts with only the Active box checked. The shown code never reads
 * the boxes back into Status.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using TelmeVan.AccessUI.Platform;

namespace TelmeVan.AccessUI.Controls
{
	/// <summary>
	/// User control for chaging the state of a device.
	/// </summary>
    public class ChangeOfStateControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Designer container, disposed in Dispose; no component in InitializeComponent is added to
        /// it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// One check box per state in ChangeStatuses; CalcFaultCodes sets each of them on every
        /// Status assignment.
        /// </summary>
        private System.Windows.Forms.CheckBox _CheckBoxNotAttached;
        private System.Windows.Forms.CheckBox _CheckBoxEntryDelay;
        private System.Windows.Forms.CheckBox _CheckBoxEntryExitDelay;
        private System.Windows.Forms.CheckBox _CheckBoxMasked;
        private System.Windows.Forms.CheckBox _CheckBoxOffline;
        private System.Windows.Forms.CheckBox _CheckBoxSupervisoryFaultCodes;
        private System.Windows.Forms.CheckBox _CheckBoxNonSettlingError;
        private System.Windows.Forms.CheckBox _CheckBoxForeignVoltage;
        private System.Windows.Forms.CheckBox _CheckBoxOpenCircuit;
        private System.Windows.Forms.CheckBox _CheckBoxShortClosed;
        private System.Windows.Forms.CheckBox _CheckBoxGroundFault;
        private System.Windows.Forms.CheckBox _CheckBoxInactive;
        private System.Windows.Forms.CheckBox _CheckBoxActive;
        /// <summary>
        /// Captions matching the check boxes; they carry no logic and get their text from
        /// resources.
        /// </summary>
        private System.Windows.Forms.Label _LabelActive;
        private System.Windows.Forms.Label _LabelInactive;
        private System.Windows.Forms.Label _LabelGroundFault;
        private System.Windows.Forms.Label _LabelShortClosed;
        private System.Windows.Forms.Label _LabelOpenCircuit;
        private System.Windows.Forms.Label _LabelForeignVoltage;
        private System.Windows.Forms.Label _LabelNonSettlingError;
        private System.Windows.Forms.Label _LabelSupervisoryFaultCodes;
        private System.Windows.Forms.Label _LabelNotAttached;
        private System.Windows.Forms.Label _LabelOffline;
        private System.Windows.Forms.Label _LabelMasked;
        private System.Windows.Forms.Label _LabelEntryExitDelay;
        private System.Windows.Forms.Label _LabelEntryDelay;

        /// <summary>
        /// Constructor.
        /// </summary>
        public ChangeOfStateControl ()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

	    #region IDisposable Implementation
		/// <summary>
		///	Clean up any resources being used.
		/// </summary>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on an explicit Dispose; the base class then
            // disposes the child controls.
            if (disposing)
            {
                if ( components != null )
                    components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code
		/// <summary>
		///	Required method for Designer support - do not modify
		/// </summary>
        private void InitializeComponent ()
        {
            // Resource lookup keyed by this type; each ApplyResources call below reads entries
            // whose names start with the given key.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChangeOfStateControl));
            // All controls are constructed before SuspendLayout so their properties can be set
            // without a relayout after each change.
            this._CheckBoxNotAttached = new System.Windows.Forms.CheckBox();
            this._CheckBoxEntryDelay = new System.Windows.Forms.CheckBox();
            this._CheckBoxEntryExitDelay = new System.Windows.Forms.CheckBox();
            this._CheckBoxMasked = new System.Windows.Forms.CheckBox();
            this._CheckBoxOffline = new System.Windows.Forms.CheckBox();
            this._CheckBoxSupervisoryFaultCodes = new System.Windows.Forms.CheckBox();
            this._CheckBoxNonSettlingError = new System.Windows.Forms.CheckBox();
            this._CheckBoxForeignVoltage = new System.Windows.Forms.CheckBox();
            this._CheckBoxOpenCircuit = new System.Windows.Forms.CheckBox();
            this._CheckBoxShortClosed = new System.Windows.Forms.CheckBox();
            this._CheckBoxGroundFault = new System.Windows.Forms.CheckBox();
            this._CheckBoxInactive = new System.Windows.Forms.CheckBox();
            this._CheckBoxActive = new System.Windows.Forms.CheckBox();
            this._LabelActive = new System.Windows.Forms.Label();
            this._LabelInactive = new System.Windows.Forms.Label();
            this._LabelGroundFault = new System.Windows.Forms.Label();
            this._LabelShortClosed = new System.Windows.Forms.Label();
            this._LabelOpenCircuit = new System.Windows.Forms.Label();
            this._LabelForeignVoltage = new System.Windows.Forms.Label();
            this._LabelNonSettlingError = new System.Windows.Forms.Label();
            this._LabelSupervisoryFaultCodes = new System.Windows.Forms.Label();
            this._LabelNotAttached = new System.Windows.Forms.Label();
            this._LabelOffline = new System.Windows.Forms.Label();
            this._LabelMasked = new System.Windows.Forms.Label();
            this._LabelEntryExitDelay = new System.Windows.Forms.Label();
            this._LabelEntryDelay = new System.Windows.Forms.Label();
            // Layout stays suspended until every control is configured and added.
            this.SuspendLayout();
            // 
            // _CheckBoxNotAttached
            // 
            resources.ApplyResources(this._CheckBoxNotAttached, "_CheckBoxNotAttached");
            // ApplyResources sets properties such as location, size and text from resource entries
            // keyed by the field name, so layout changes belong in the resource file, not here.
            this._CheckBoxNotAttached.Name = "_CheckBoxNotAttached";
            // 
            // _CheckBoxEntryDelay
            // 
            resources.ApplyResources(this._CheckBoxEntryDelay, "_CheckBoxEntryDelay");
            this._CheckBoxEntryDelay.Name = "_CheckBoxEntryDelay";
            // 
            // _CheckBoxEntryExitDelay
            // 
            resources.ApplyResources(this._CheckBoxEntryExitDelay, "_CheckBoxEntryExitDelay");
            this._CheckBoxEntryExitDelay.Name = "_CheckBoxEntryExitDelay";
            // 
            // _CheckBoxMasked
            // 
            resources.ApplyResources(this._CheckBoxMasked, "_CheckBoxMasked");
            this._CheckBoxMasked.Name = "_CheckBoxMasked";
            // 
            // _CheckBoxOffline
            // 
            resources.ApplyResources(this._CheckBoxOffline, "_CheckBoxOffline");
            this._CheckBoxOffline.Name = "_CheckBoxOffline";
            // 
            // _CheckBoxSupervisoryFaultCodes
            // 
            resources.ApplyResources(this._CheckBoxSupervisoryFaultCodes, "_CheckBoxSupervisoryFaultCodes");
            this._CheckBoxSupervisoryFaultCodes.Name = "_CheckBoxSupervisoryFaultCodes";
            // 
            // _CheckBoxNonSettlingError
            // 
            resources.ApplyResources(this._CheckBoxNonSettlingError, "_CheckBoxNonSettlingError");
            this._CheckBoxNonSettlingError.Name = "_CheckBoxNonSettlingError";
            // 
            // _CheckBoxForeignVoltage
            // 
            resources.ApplyResources(this._CheckBoxForeignVoltage, "_CheckBoxForeignVoltage");
            this._CheckBoxForeignVoltage.Name = "_CheckBoxForeignVoltage";
            // 
            // _CheckBoxOpenCircuit
            // 
            resources.ApplyResources(this._CheckBoxOpenCircuit, "_CheckBoxOpenCircuit");
            this._CheckBoxOpenCircuit.Name = "_CheckBoxOpenCircuit";
            // 
            // _CheckBoxShortClosed
            // 
            resources.ApplyResources(this._CheckBoxShortClosed, "_CheckBoxShortClosed");
            this._CheckBoxShortClosed.Name = "_CheckBoxShortClosed";
            // 
            // _CheckBoxGroundFault
            // 
            resources.ApplyResources(this._CheckBoxGroundFault, "_CheckBoxGroundFault");
            this._CheckBoxGroundFault.Name = "_CheckBoxGroundFault";
            // 
            // _CheckBoxInactive
            // 
            resources.ApplyResources(this._CheckBoxInactive, "_CheckBoxInactive");
            this._CheckBoxInactive.Name = "_CheckBoxInactive";
            // 
            // _CheckBoxActive
            // 
            resources.ApplyResources(this._CheckBoxActive, "_CheckBoxActive");
            // Active starts checked so the control shows a sensible state before any Status is
            // assigned; the first Status assignment overwrites it.
            this._CheckBoxActive.Checked = true;
            this._CheckBoxActive.CheckState = System.Windows.Forms.CheckState.Checked;
            // Active alone has an explicit black fore color; the others take whatever the
            // resources or parent give.
            this._CheckBoxActive.ForeColor = System.Drawing.Color.Black;
            this._CheckBoxActive.Name = "_CheckBoxActive";
            // 
            // _LabelActive
            // 
            resources.ApplyResources(this._LabelActive, "_LabelActive");
            // Each label is configured like the check boxes: resources first, then Name.
            this._LabelActive.Name = "_LabelActive";
            // 
            // _LabelInactive
            // 
            resources.ApplyResources(this._LabelInactive, "_LabelInactive");
            this._LabelInactive.Name = "_LabelInactive";
            // 
            // _LabelGroundFault
            // 
            resources.ApplyResources(this._LabelGroundFault, "_LabelGroundFault");
            this._LabelGroundFault.Name = "_LabelGroundFault";
            // 
            // _LabelShortClosed
            // 
            resources.ApplyResources(this._LabelShortClosed, "_LabelShortClosed");
            this._LabelShortClosed.Name = "_LabelShortClosed";
            // 
            // _LabelOpenCircuit
            // 
            resources.ApplyResources(this._LabelOpenCircuit, "_LabelOpenCircuit");
            this._LabelOpenCircuit.Name = "_LabelOpenCircuit";
            // 
            // _LabelForeignVoltage
            // 
            resources.ApplyResources(this._LabelForeignVoltage, "_LabelForeignVoltage");
            this._LabelForeignVoltage.Name = "_LabelForeignVoltage";
            // 
            // _LabelNonSettlingError
            // 
            resources.ApplyResources(this._LabelNonSettlingError, "_LabelNonSettlingError");
            this._LabelNonSettlingError.Name = "_LabelNonSettlingError";
            // 
            // _LabelSupervisoryFaultCodes
            // 
            resources.ApplyResources(this._LabelSupervisoryFaultCodes, "_LabelSupervisoryFaultCodes");
            this._LabelSupervisoryFaultCodes.Name = "_LabelSupervisoryFaultCodes";
            // 
            // _LabelNotAttached
            // 
            resources.ApplyResources(this._LabelNotAttached, "_LabelNotAttached");
            this._LabelNotAttached.Name = "_LabelNotAttached";
            // 
            // _LabelOffline
            // 
            resources.ApplyResources(this._LabelOffline, "_LabelOffline");
            this._LabelOffline.Name = "_LabelOffline";
            // 
            // _LabelMasked
            // 
            resources.ApplyResources(this._LabelMasked, "_LabelMasked");
            this._LabelMasked.Name = "_LabelMasked";
            // 
            // _LabelEntryExitDelay
            // 
            resources.ApplyResources(this._LabelEntryExitDelay, "_LabelEntryExitDelay");
            this._LabelEntryExitDelay.Name = "_LabelEntryExitDelay";
            // 
            // _LabelEntryDelay
            // 
            resources.ApplyResources(this._LabelEntryDelay, "_LabelEntryDelay");
            this._LabelEntryDelay.Name = "_LabelEntryDelay";
            // 
            // ChangeOfStateControl
            // 
            resources.ApplyResources(this, "$this");
            // Font scaling resizes the resource-defined positions when the system font differs.
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            // Controls added earlier sit higher in the z-order, so labels are above the check
            // boxes wherever they overlap.
            this.Controls.Add(this._LabelEntryDelay);
            this.Controls.Add(this._LabelEntryExitDelay);
            this.Controls.Add(this._LabelMasked);
            this.Controls.Add(this._LabelOffline);
            this.Controls.Add(this._LabelNotAttached);
            this.Controls.Add(this._LabelNonSettlingError);
            this.Controls.Add(this._LabelForeignVoltage);
            this.Controls.Add(this._LabelOpenCircuit);
            this.Controls.Add(this._LabelShortClosed);
            this.Controls.Add(this._LabelGroundFault);
            this.Controls.Add(this._LabelInactive);
            this.Controls.Add(this._LabelActive);
            this.Controls.Add(this._CheckBoxNotAttached);
            this.Controls.Add(this._CheckBoxEntryDelay);
            this.Controls.Add(this._CheckBoxEntryExitDelay);
            this.Controls.Add(this._CheckBoxMasked);
            this.Controls.Add(this._CheckBoxOffline);
            this.Controls.Add(this._CheckBoxSupervisoryFaultCodes);
            this.Controls.Add(this._CheckBoxNonSettlingError);
            this.Controls.Add(this._CheckBoxForeignVoltage);
            this.Controls.Add(this._CheckBoxOpenCircuit);
            this.Controls.Add(this._CheckBoxShortClosed);
            this.Controls.Add(this._CheckBoxGroundFault);
            this.Controls.Add(this._CheckBoxInactive);
            this.Controls.Add(this._CheckBoxActive);
            // The supervisory fault label is added last and so sits lowest in the z-order.
            this.Controls.Add(this._LabelSupervisoryFaultCodes);
            this.Name = "ChangeOfStateControl";
            // Layout resumes without an immediate pass, then PerformLayout runs one pass for all
            // the added controls.
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region State Fields & Properties

        /// <summary>
        ///	Stores the bits of the effected state.
        /// </summary>
        private short _Status = 0;

        /// <summary>
        ///	Gets and sets the system state binary code.
        /// </summary>
        public short Status
        {
            // Returns the last assigned code; the check boxes cannot change it.
            get
            {
                return _Status;
            }
            // Every assignment, even of the same value, rewrites all check boxes.
            set
            {
                //	define ourselves
                _Status = value;

                //	determine which bits are set for fault error codes
                this.CalcFaultCodes( _Status );
            }
        }

        /// <summary>
        /// Works from the _Status field, so the setter must assign the field before calling it; it
        /// always writes every box's Checked state, clearing any left from an earlier code.
        /// </summary>
        private void CalcFaultCodes( int chgData )
        {
            //	determine which bits are set for fault error codes
            int iSTAT = Convert.ToInt32( _Status );
            // iFLT keeps only the bits inside the supervisory fault mask; bits outside it, such as
            // the flag states tested further down, do not affect the fault comparisons.
            int iFLT = Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFaultCodes) & iSTAT;

            // This is an equality test, not a bit test: Active is checked only when the whole
            // masked field equals the Active value, so the fault boxes act like an enumeration.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Active) == iFLT )
                _CheckBoxActive.Checked = true;
            else
                _CheckBoxActive.Checked = false;

            // Same comparison for Inactive; it is checked only when the masked field equals its
            // value exactly.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Inactive) == iFLT )
                _CheckBoxInactive.Checked = true;
            else
                _CheckBoxInactive.Checked = false;
            
            // GroundFault, ShortClosed, OpenCircuit, ForeignVoltage and NonSettlingError follow
            // the same equality rule against iFLT.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.GroundFault) == iFLT )
                _CheckBoxGroundFault.Checked = true;
            else
                _CheckBoxGroundFault.Checked = false;
            
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.ShortClosed) == iFLT )
                _CheckBoxShortClosed.Checked = true;
            else
                _CheckBoxShortClosed.Checked = false;
            
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.OpenCircuit) == iFLT )
                _CheckBoxOpenCircuit.Checked = true;
            else
                _CheckBoxOpenCircuit.Checked = false;
            
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.ForeignVoltage) == iFLT )
                _CheckBoxForeignVoltage.Checked = true;
            else
                _CheckBoxForeignVoltage.Checked = false;
            
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NonSettlingError) == iFLT )
                _CheckBoxNonSettlingError.Checked = true;
            else
                _CheckBoxNonSettlingError.Checked = false;
            
            // The mask value is compared against itself too, so this box is checked only when
            // every bit of the mask is set.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.SupervisoryFaultCodes) == iFLT )
                _CheckBoxSupervisoryFaultCodes.Checked = true;
            else
                _CheckBoxSupervisoryFaultCodes.Checked = false;
            
            // Flag test: Offline is checked when all of its bits are present in the status,
            // whatever the other bits hold, so it can be checked together with a fault box.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Offline) & iSTAT) )
                _CheckBoxOffline.Checked = true;
            else
                _CheckBoxOffline.Checked = false;
            
            // Masked uses the same all-bits-present test on the full status, not on iFLT.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Masked) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.Masked) & iSTAT) )
                _CheckBoxMasked.Checked = true;
            else
                _CheckBoxMasked.Checked = false;
            
            // EntryExitDelay is tested as an independent flag in the same way.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryExitDelay) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryExitDelay) & iSTAT ))
                _CheckBoxEntryExitDelay.Checked = true;
            else
                _CheckBoxEntryExitDelay.Checked = false;
            
            // EntryDelay is its own flag test, made apart from EntryExitDelay.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryDelay) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.EntryDelay) & iSTAT ) )
                _CheckBoxEntryDelay.Checked = true;
            else
                _CheckBoxEntryDelay.Checked = false;
            
            // NotAttached is the last independent flag; like the others it reads the full status
            // value.
            if ( Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached) == (Convert.ToInt32(TelmeVan.Access.Common.ChangeStatuses.NotAttached) & iSTAT ))
                _CheckBoxNotAttached.Checked = true;
            else
                _CheckBoxNotAttached.Checked = false;
        }
        #endregion

    }
}
