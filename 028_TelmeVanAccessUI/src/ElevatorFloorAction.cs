/*
 * Provides the action panel for one elevator floor, showing its name and icon and sending the
 * command picked in the embedded action control. The floor constructor stores the floor, registers
 * the execute button with the base class's list, hides the inherited status tab and wires the
 * click handler. A click runs Execute, whose boolean result becomes a success or failure message
 * box.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows.Forms.Layout;

using TelmeVan;
using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
   public class ElevatorFloorAction : HardwareStatusBase
   {
      /// <summary>
      /// Set only by the floor constructor, yet SetActionImageIndex and LoadControls both read it.
      /// </summary>
      private ElevatorFloor _elevatorFloor;
      protected Label _labelNameElevatorFloor;
      private System.ComponentModel.IContainer components;
      protected Controls.ActionElevatorFloor actionElevatorFloor;
      private TabPage _TabFloorActions;
      private Label _labelName;

      #region Constructors

      public ElevatorFloorAction()
      {
         // Needed for Windows Form Designer support
         InitializeComponent();
      }

      public ElevatorFloorAction(IMainFormAccessMethods methods)
         : base(methods)
      {
         // Needed for Windows Form Designer support
         InitializeComponent();
      }

      public ElevatorFloorAction(ElevatorFloor elevatorFloor,
         IMainFormAccessMethods methods)
         : base(methods)
      {
         // Needed for Windows Form Designer support
         InitializeComponent();
         _elevatorFloor = elevatorFloor;
         // Only this constructor registers the button and removes the status tab, so the other
         // constructors keep the status tab.
         _ExecuteButtons.Add(actionElevatorFloor.ButtonExecute);
         _TabControlActions.TabPages.Remove(_TabPageStatus);
         actionElevatorFloor.ButtonExecute.Click += ButtonExecute_Click;
      }
      #endregion

      /// <summary>
      /// A false result, including one for an unrecognized command, shows the failure text. An
      /// exception goes to the application handler and then to the base error handling, and no
      /// result box is shown.
      /// </summary>
      private void ButtonExecute_Click(object sender, EventArgs e)
      {
         try
         {
            bool result = Execute();
            if (result)
               MessageBox.Show(this, Constant.CmdSuccess, Constant.CmdResult);
            else
               MessageBox.Show(this, Constant.CmdFailed, Constant.CmdResult);
         }
         catch (Exception ex)
         {
            AppContext.One.ExHandler.Handle(ex);
            HandleCommandExecutionError();
         }
      }

      #region Functions
      #region Public

      #endregion

      #region Protected

      protected void PopulateControls(string name)
      {
         _labelNameElevatorFloor.Text = name;
      }
      protected override void SetActionImageIndex()
      {
         _LabelImage.ImageIndex = _elevatorFloor.DefaultIcon;
      }
      protected override void LoadControls()
      {
         try
         {
            // Any failure other than IDDataException, such as a null floor, is traced and
            // rewrapped with a load-failure message before being handled.
            PopulateControls(_elevatorFloor.Name);
         }
         catch (IDDataException ex)
         {
            AppContext.One.ExHandler.Handle(ex);
         }
         catch (Exception ex)
         {
            ex.WriteToTrace();
            AccessUIException exc =
               new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
            AppContext.One.ExHandler.Handle(exc);
         }
      }
      #endregion Protected

      /// <summary>
      /// Virtual so a subclass can target another object. The numbers map as 1 to turn off, 2 to
      /// turn on, 3 to pulse and 4 to return to normal. Each case builds a fresh command with the
      /// access methods and this floor and returns its ExecuteWithResult outcome. Any other value
      /// returns false and sends nothing.
      /// </summary>
      protected virtual bool Execute()
      {
         short command = actionElevatorFloor.Command;

         switch (command)
         {
            case 1:
               CustomCommand.CommandElevatorFloorTurnOff commandOff =
                  new CustomCommand.CommandElevatorFloorTurnOff();
               commandOff.Methods = AccessMethods;
               commandOff.PointBO = _elevatorFloor;
               return commandOff.ExecuteWithResult();

            case 2:
               CustomCommand.CommandElevatorFloorTurnOn commandOn =
                  new CustomCommand.CommandElevatorFloorTurnOn();
               commandOn.Methods = AccessMethods;
               commandOn.PointBO = _elevatorFloor;
               return commandOn.ExecuteWithResult();

            case 3:
               CustomCommand.CommandElevatorFloorPulse commandPulse =
                  new CustomCommand.CommandElevatorFloorPulse();
               commandPulse.Methods = AccessMethods;
               commandPulse.PointBO = _elevatorFloor;
               return commandPulse.ExecuteWithResult();

            case 4:
               CustomCommand.CommandElevatorFloorReturnToNormal commandNormal =
                  new CustomCommand.CommandElevatorFloorReturnToNormal();
               commandNormal.Methods = AccessMethods;
               commandNormal.PointBO = _elevatorFloor;
               return commandNormal.ExecuteWithResult();

             default:
                  return false;

         }
      }

      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
            components.Dispose();
         base.Dispose(disposing);
      }

      /// <summary>
      /// Creates the floor tab, the action control and both labels, and applies localized resources
      /// and tooltips. It also sets the action control's initial command to 2, so turn on is
      /// preselected.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ElevatorFloorAction));
         this._TabFloorActions = new System.Windows.Forms.TabPage();
         this.actionElevatorFloor = new TelmeVan.AccessUI.Controls.ActionElevatorFloor();
         this._labelNameElevatorFloor = new System.Windows.Forms.Label();
         this._labelName = new System.Windows.Forms.Label();
         this._TabControlActions.SuspendLayout();
         this._TabPageStatus.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
         this._TabFloorActions.SuspendLayout();
         this.SuspendLayout();
         // 
         // _LabelInstructions
         // 
         resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
         this._ToolTip.SetToolTip(this._LabelInstructions, resources.GetString("_LabelInstructions.ToolTip"));
         // 
         // _LabelImage
         // 
         resources.ApplyResources(this._LabelImage, "_LabelImage");
         this._ToolTip.SetToolTip(this._LabelImage, resources.GetString("_LabelImage.ToolTip"));
         // 
         // _TabControlActions
         // 
         resources.ApplyResources(this._TabControlActions, "_TabControlActions");
         this._TabControlActions.Controls.Add(this._TabFloorActions);
         this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
         this._TabControlActions.Controls.SetChildIndex(this._TabFloorActions, 0);
         this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
         // 
         // _TabPageStatus
         // 
         resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
         this._ToolTip.SetToolTip(this._TabPageStatus, resources.GetString("_TabPageStatus.ToolTip"));
         // 
         // _ButtonUpdateStatus
         // 
         resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
         this._ToolTip.SetToolTip(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.ToolTip"));
         // 
         // _ButtonClose
         // 
         resources.ApplyResources(this._ButtonClose, "_ButtonClose");
         this._ToolTip.SetToolTip(this._ButtonClose, resources.GetString("_ButtonClose.ToolTip"));
         // 
         // _TabFloorActions
         // 
         resources.ApplyResources(this._TabFloorActions, "_TabFloorActions");
         this._TabFloorActions.Controls.Add(this.actionElevatorFloor);
         this._TabFloorActions.Controls.Add(this._labelNameElevatorFloor);
         this._TabFloorActions.Controls.Add(this._labelName);
         this._TabFloorActions.Name = "_TabFloorActions";
         this._ToolTip.SetToolTip(this._TabFloorActions, resources.GetString("_TabFloorActions.ToolTip"));
         this._TabFloorActions.UseVisualStyleBackColor = true;
         // 
         // actionElevatorFloor
         // 
         resources.ApplyResources(this.actionElevatorFloor, "actionElevatorFloor");
         this.actionElevatorFloor.Command = 2;
         this.actionElevatorFloor.EnableAutoResize = false;
         this.actionElevatorFloor.Name = "actionElevatorFloor";
         this.actionElevatorFloor.ShowExecuteButton = true;
         this._ToolTip.SetToolTip(this.actionElevatorFloor, resources.GetString("actionElevatorFloor.ToolTip"));
         // 
         // _labelNameElevatorFloor
         // 
         resources.ApplyResources(this._labelNameElevatorFloor, "_labelNameElevatorFloor");
         this._labelNameElevatorFloor.Name = "_labelNameElevatorFloor";
         this._ToolTip.SetToolTip(this._labelNameElevatorFloor, resources.GetString("_labelNameElevatorFloor.ToolTip"));
         // 
         // _labelName
         // 
         resources.ApplyResources(this._labelName, "_labelName");
         this._labelName.Name = "_labelName";
         this._ToolTip.SetToolTip(this._labelName, resources.GetString("_labelName.ToolTip"));
         // 
         // $this
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Name = "ElevatorFloorAction";
         this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
         this._TabControlActions.ResumeLayout(false);
         this._TabPageStatus.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
         this._TabFloorActions.ResumeLayout(false);
         this._TabFloorActions.PerformLayout();
         this.ResumeLayout(false);

      }
      #endregion Functions

   }
}
