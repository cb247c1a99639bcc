/*
 * Reuses the floor action panel for an elevator floor group: the inherited form and action control
 * stay, while the group supplies the name, icon and command target. The base constructor runs the
 * floor panel's designer setup first. This class's InitializeComponent then reapplies its own
 * resources to the inherited controls. A static helper formats a per-floor success and failure
 * summary.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Data;
using TelmeVan.Extensions;
using System.Collections.Generic;


namespace TelmeVan.AccessUI
{
    public class ElevatorFloorGroupAction : ElevatorFloorAction
   {
      /// <summary>
      /// Set only by the group constructor; the icon and label code read it.
      /// </summary>
      private ElevatorFloorGroup _elevatorFloorGroup;
      private System.ComponentModel.IContainer components;

      #region Constructors

      public ElevatorFloorGroupAction()
      {
         // Needed for Windows Form Designer support
         InitializeComponent();
      }

      public ElevatorFloorGroupAction(IMainFormAccessMethods methods)
         : base(methods)
      {
         // Needed for Windows Form Designer support
         InitializeComponent();
      }

      public ElevatorFloorGroupAction(ElevatorFloorGroup elevatorFloorGroup,
         IMainFormAccessMethods methods)
         : base(methods)
      {
         // Needed for Windows Form Designer support
         InitializeComponent();
         // The base constructor used here neither registers the button, removes the status tab nor
         // wires a handler, so this constructor does each once. The floor panel's message-box
         // handler never runs.
         _elevatorFloorGroup = elevatorFloorGroup;
         _ExecuteButtons.Add(actionElevatorFloor.ButtonExecute);
         _TabControlActions.TabPages.Remove(_TabPageStatus);
         actionElevatorFloor.ButtonExecute.Click += ButtonExecute_Click;
      }
      #endregion

      /// <summary>
      /// Execute's return value is not read here; exceptions take the same handler path as the
      /// floor panel.
      /// </summary>
      private void ButtonExecute_Click(object sender, EventArgs e)
      {
         try
         {
            Execute();
            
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

      protected override  void SetActionImageIndex()
      {
         _LabelImage.ImageIndex = _elevatorFloorGroup.DefaultIcon;
      }
      protected override void LoadControls()
      {
         try
         {
            _labelNameElevatorFloor.Text=_elevatorFloorGroup.Name;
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
      /// Maps 1 to 4 onto group turn off, turn on, pulse and return to normal, each sent with the
      /// access methods and the stored group through ExecuteWithSuccessNotification. It returns
      /// true in every case, including an unrecognized number, which sends nothing.
      /// </summary>
      protected override bool Execute()
      {
         
         short command = actionElevatorFloor.Command;

         switch (command)
         {
            case 1: 
               CustomCommand.CommandElevatorFloorGroupTurnOff commandOff = 
                  new CustomCommand.CommandElevatorFloorGroupTurnOff();
               commandOff.Methods = _accessMethods;
               commandOff.PointBO = _elevatorFloorGroup;
               commandOff.ExecuteWithSuccessNotification();
               break;

            case 2:
               CustomCommand.CommandElevatorFloorGroupTurnOn commandOn =
                  new CustomCommand.CommandElevatorFloorGroupTurnOn();
               commandOn.Methods = _accessMethods;
               commandOn.PointBO = _elevatorFloorGroup;
               commandOn.ExecuteWithSuccessNotification();
                  break;

            case 3:
               CustomCommand.CommandElevatorFloorGroupPulse commandPulse =
                  new CustomCommand.CommandElevatorFloorGroupPulse();
               commandPulse.Methods = _accessMethods;
               commandPulse.PointBO = _elevatorFloorGroup;
               commandPulse.ExecuteWithSuccessNotification();
                  break;

            case 4:
                  CustomCommand.CommandElevatorFloorGroupReturnToNormal commandNormal =
                  new CustomCommand.CommandElevatorFloorGroupReturnToNormal();
                  commandNormal.Methods = _accessMethods;
                  commandNormal.PointBO = _elevatorFloorGroup;
                  commandNormal.ExecuteWithSuccessNotification();
                  break;
         }
        return true;
      }

      /// <summary>
      /// Joins each list's names with commas, so floors A and B become "A, B". It shows both under
      /// the succeeded and failed headings in one message box with no owner window. An empty list
      /// leaves its section blank, and a null list throws when enumerated.
      /// </summary>
      public static void DisplayActionResult(List<ElevatorFloor> successfulFloors, List<ElevatorFloor> failedFloors)
      {
         string strPassedFloorNames = string.Empty;
         string strFailedFloorNames = string.Empty;
         foreach (ElevatorFloor elevatorFloor in successfulFloors)
         {
            // The separator depends on whether the text so far is empty, so a floor with an empty
            // Name adds nothing and the next name follows without a comma.
            if (strPassedFloorNames == string.Empty)
               strPassedFloorNames = elevatorFloor.Name;
            else
               strPassedFloorNames = strPassedFloorNames + ", " + elevatorFloor.Name;
         }
         foreach (ElevatorFloor elevatorFloor in failedFloors)
         {
            if (strFailedFloorNames == string.Empty)
               strFailedFloorNames = elevatorFloor.Name;
            else
               strFailedFloorNames = strFailedFloorNames + ", " + elevatorFloor.Name;
         }
         MessageBox.Show(TelmeVan.Access.Common.ResUI.Command_succeeded_on_the_following_floors + Environment.NewLine + strPassedFloorNames + Environment.NewLine + Environment.NewLine + TelmeVan.Access.Common.ResUI.Command_failed_on_the_following_floors + Environment.NewLine + strFailedFloorNames, Constant.CmdResult);
      }

      protected override void Dispose(bool disposing)
      {
         if (disposing && (components != null))
            components.Dispose();
         base.Dispose(disposing);
      }

      /// <summary>
      /// Builds no controls and only restyles those the base panel created, so it must run after
      /// the base constructor.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ElevatorFloorGroupAction));
         this._TabControlActions.SuspendLayout();
         this._TabPageStatus.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
         this.SuspendLayout();
         // 
         // _labelNameElevatorFloor
         // 
         resources.ApplyResources(this._labelNameElevatorFloor, "_labelNameElevatorFloor");
         this._ToolTip.SetToolTip(this._labelNameElevatorFloor, resources.GetString("_labelNameElevatorFloor.ToolTip"));
         // 
         // actionElevatorFloor
         // 
         resources.ApplyResources(this.actionElevatorFloor, "actionElevatorFloor");
         this._ToolTip.SetToolTip(this.actionElevatorFloor, resources.GetString("actionElevatorFloor.ToolTip"));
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
         this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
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
         // $this
         // 
         resources.ApplyResources(this, "$this");
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
         this.Name = "ElevatorFloorGroupAction";
         this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
         this._TabControlActions.ResumeLayout(false);
         this._TabPageStatus.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
         this.ResumeLayout(false);

      }
      #endregion Functions

   }
}
