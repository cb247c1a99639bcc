using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.BusinessObject;
using TelmeVan.Common;

namespace TelmeVan.AccessUI.PropertiesDialogs
{
    /// <summary>
    /// Elevator Floor Propeties Dialog
    /// </summary>
    public class ElevatorFloorProperties : PropertiesBase
    {
        private ElevatorFloor _elevatorFloor;
        private System.ComponentModel.IContainer components;
        private Label lblRelay;
        private Label lblRelayName;

        /// <summary>Initializes a new instance of the elevator floor properties.</summary>
        public ElevatorFloorProperties()
        {
            // Parameterless constructor used by the Windows Forms designer; no floor is bound, so
            // GetControls must not run on this instance.
            this.InitializeComponent();
        }

        /// <summary>Initializes a new instance of the ElevatorFloorProperties.</summary>
        /// <param name="elevatorFloor">
        /// Elevator floor device to populate the properties dialog fields with.
        /// </param>
        /// <param name="isEditMode">
        /// True to display the properties dialog for housekeeping.
        /// False to display the properties dialog for read-only.
        /// </param>
        public ElevatorFloorProperties(ElevatorFloor elevatorFloor, bool isEditMode)
            : base(elevatorFloor)
        {
            this.InitializeComponent();
            // Keep the caller's object so that GetControls writes the edits back into that same
            // instance.
            _elevatorFloor = elevatorFloor;
            TelmeVan.Premisys.ElevatorFloor.Read(elevatorFloor.ElevatorFloorID);
            // The relay label shows the name of the node that owns the floor's output point,
            // looked up from the floor's ID rather than from the passed object.
            TelmeVan.Premisys.AccessUIBase arrRow = TelmeVan.Premisys.OutputPoint.Read(TelmeVan.Premisys.ElevatorFloor.Read(elevatorFloor.ElevatorFloorID).Output_ID.Value);
            lblRelayName.Text = arrRow.Node.Name;
            IsEditMode = isEditMode;
        }

        /// <summary>
        /// Copies the values entered in the controls
        /// into the elevator floor
        /// </summary>
        protected override void GetControls()
        {
            // Trim so leading or trailing spaces are never stored, and a name of only spaces is
            // stored as empty.
            _elevatorFloor.Name = _TextBoxName.Text.Trim();
            _elevatorFloor.Description = _TextBoxDescription.Text.Trim();
            // Base copies its own fields after the floor-specific ones are set.
            base.GetControls();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">True if managed resources should be disposed; otherwise, false</param>
        protected override void Dispose(bool disposing)
        {
            // The components container is null when the designer created no components.
            if (disposing && components != null)
                components.Dispose();
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not
        /// modify the contents of this method with the
        /// code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblRelay = new System.Windows.Forms.Label();
            this.lblRelayName = new System.Windows.Forms.Label();
            this._TabControlProperties.SuspendLayout();
            this._TabPageMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).BeginInit();
            this.SuspendLayout();
            // 
            // _TabPageMain
            // 
            this._TabPageMain.Controls.Add(this.lblRelayName);
            this._TabPageMain.Controls.Add(this.lblRelay);
            this._TabPageMain.Controls.SetChildIndex(this.lblRelay, 0);
            this._TabPageMain.Controls.SetChildIndex(this.lblRelayName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxName, 0);
            this._TabPageMain.Controls.SetChildIndex(this._LabelDescription, 0);
            this._TabPageMain.Controls.SetChildIndex(this._TextBoxDescription, 0);
            // 
            // _LabelInstructions
            // 
            this._LabelInstructions.Text = "Enter the information for the Elevator Floor";
            // 
            // _checkSetDefault
            // 
            this._checkSetDefault.Visible = false;
            // 
            // lblRelay
            // 
            this.lblRelay.Location = new System.Drawing.Point(8, 89);
            this.lblRelay.Name = "lblRelay";
            this.lblRelay.Size = new System.Drawing.Size(80, 16);
            this.lblRelay.TabIndex = 4;
            this.lblRelay.Text = "Relay:";
            // 
            // lblRelayName
            // 
            this.lblRelayName.Location = new System.Drawing.Point(96, 89);
            this.lblRelayName.Name = "lblRelayName";
            this.lblRelayName.Size = new System.Drawing.Size(280, 23);
            this.lblRelayName.TabIndex = 5;
            // 
            // ElevatorFloorProperties
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(518, 355);
            this.Name = "ElevatorFloorProperties";
            this.Text = "Elevator Floor Properties";
            this._TabControlProperties.ResumeLayout(false);
            this._TabPageMain.ResumeLayout(false);
            this._TabPageMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this._RequiredFieldValidatorName)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
