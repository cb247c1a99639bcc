/*
 * Shows one control point, sends it Off, On, Pulse or Repeat commands and shows its reported
 * status on a second tab. The constructor that takes a ControlPoint stores it, moves the status
 * tab and wires the execute button. LoadControls fills the output combo box and the status
 * description map, then calls PopulateControls to preselect a default command read from
 * configuration. A click on execute validates the input and runs Execute between
 * PrepareCommandExecution and FinalizeCommandExecution. The last four overrides build the status
 * filter, send the status request, accept control point reports and copy the reported status into
 * the change-of-state control.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using TelmeVan.Access.Common;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;
using TelmeVan.Premisys;


namespace TelmeVan.AccessUI
{
   /// <summary>
   /// Summary description for ControlPointActions.
   /// </summary>
   [System.ComponentModel.Localizable(false)]
   public class ControlPointActions : HardwareStatusBase
   {
      /// <summary>
      /// Required designer variable.
      /// </summary>
      private System.ComponentModel.Container components = null;
      /// <summary>
      /// Need a static constant to pass in to Asi.StatusRequestControlPoint 
      /// as the request count
      /// </summary>
      private const short STATUS_CP_REQUEST_COUNT = 1;
      #region Controls
      /// <summary>
      /// Label that holds control point output name.
      /// </summary>
      protected System.Windows.Forms.Label _labelOutputControlPoint;
      /// <summary>
      /// Label that holds name.
      /// </summary>
      protected System.Windows.Forms.Label _labelOutput;
      /// <summary>
      /// User Control that handles setting control point to
      /// On, Off, Pulse or Repeat.
      /// </summary>
      protected Controls.ActionControlPoint _actionControlPoint;
      private System.Windows.Forms.TabPage _tabPageControlPoint;     
      private System.Windows.Forms.ComboBox _comboBoxOutput;
      private System.Windows.Forms.Label _labelNameControlPoint;
      /// <summary>
      /// HEW Status Control
      /// </summary>
      /// <remarks>For use in Hardware Status Testing</remarks>
      protected Controls.ChangeOfStateControl _changeOfStateControl;
      private HelpProvider _helpProvider;
      private Label _labelName;
      /// <summary>
      /// The point that every command, lookup and status request targets. Only the two-argument
      /// constructor sets it, and Execute, SetActionImageIndex, LoadControls and the status
      /// overrides all read it.
      /// </summary>
      private ControlPoint _controlPoint;
      #endregion
      /// <summary>
      /// Maps each ChangeOfState_ID to its description. LoadControls builds a new map on each call.
      /// </summary>
      private Dictionary<short, string> _mapStatusToDescription;

      #region Ctors

      /// <summary>
      /// Initializes a new instance of the <see cref="ControlPointActions"/> class.
      /// </summary>
      [System.ComponentModel.Localizable(false)]
      public ControlPointActions()
      {

         // This call is required by the Windows Form Designer.
         InitializeComponent();
         // The help file sits in a folder named after the UI culture, e.g. culture "en-US" gives
         // StartupPath\en-US\IDentiHelp.chm. Only this constructor sets the help namespace.
         _helpProvider.HelpNamespace = Application.StartupPath
            + "\\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name
            + "\\IDentiHelp.chm";

      }

      /// <summary>
      /// Initializes a new instance of the <see cref="ControlPointActions"/> class.
      /// </summary>
      /// <param name="methods"></param>
      /// <remarks>Called whenever an AccessBO is created from an unspecific calling point, usually by the
      /// AccessBOFactory.</remarks>
      public ControlPointActions(IMainFormAccessMethods methods): base(methods)
      {

         // This call is required by the Windows.Forms Form Designer.
         InitializeComponent();
      }

      /// <summary>
      /// Initializes a new instance of the <see cref="ControlPointActions"/> class.
      /// </summary>
      /// <param name="controlPoint">The control point.</param>
      /// <param name="methods">The methods.</param>
      /// <remarks>This ctor called when an AccessBO is created from a specific calling point.</remarks>
      public ControlPointActions(ControlPoint controlPoint, IMainFormAccessMethods methods): base(methods)
      {

         // This call is required by the Windows.Forms Form Designer.
         InitializeComponent();

         // Fill Local Values (These values might be set from elsewhere)
         _controlPoint = controlPoint;
         _ExecuteButtons.Add(_actionControlPoint.ButtonExecute);

         // Removing and re-adding the status tab puts it last in TabPages, after the control point
         // tab that InitializeComponent added.
         _TabControlActions.TabPages.Remove(_TabPageStatus);
         _TabControlActions.TabPages.Add(_TabPageStatus);
         // Subscribed only in this constructor; Dispose removes it again.
         _actionControlPoint.ButtonExecute.Click += _ButtonExecute_Click;

      }
      #endregion

      #region Windows Form Designer generated code
      /// <summary>
      /// Required method for Designer support - do not modify
      /// the contents of this method with the code editor.
      /// </summary>
      private void InitializeComponent()
      {
         System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlPointActions));
         this._tabPageControlPoint = new System.Windows.Forms.TabPage();
         this._actionControlPoint = new TelmeVan.AccessUI.Controls.ActionControlPoint();
         this._comboBoxOutput = new System.Windows.Forms.ComboBox();
         this._labelOutputControlPoint = new System.Windows.Forms.Label();
         this._labelNameControlPoint = new System.Windows.Forms.Label();
         this._labelOutput = new System.Windows.Forms.Label();
         this._labelName = new System.Windows.Forms.Label();
         this._changeOfStateControl = new TelmeVan.AccessUI.Controls.ChangeOfStateControl();
         this._helpProvider = new System.Windows.Forms.HelpProvider();
         this._TabControlActions.SuspendLayout();
         this._TabPageStatus.SuspendLayout();
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
         this._tabPageControlPoint.SuspendLayout();
         this.SuspendLayout();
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
         this._TabControlActions.Controls.Add(this._tabPageControlPoint);
         this._helpProvider.SetHelpKeyword(this._TabControlActions, resources.GetString("_TabControlActions.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._TabControlActions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlActions.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._TabControlActions, resources.GetString("_TabControlActions.HelpString"));
         this._helpProvider.SetShowHelp(this._TabControlActions, ((bool)(resources.GetObject("_TabControlActions.ShowHelp"))));
         this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
         this._TabControlActions.Controls.SetChildIndex(this._tabPageControlPoint, 0);
         this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
         // 
         // _TabPageStatus
         // 
         resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
         this._TabPageStatus.Controls.Add(this._changeOfStateControl);
         this._helpProvider.SetHelpKeyword(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._TabPageStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageStatus.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpString"));
         this._helpProvider.SetShowHelp(this._TabPageStatus, ((bool)(resources.GetObject("_TabPageStatus.ShowHelp"))));
         this._ToolTip.SetToolTip(this._TabPageStatus, resources.GetString("_TabPageStatus.ToolTip"));
         this._TabPageStatus.Controls.SetChildIndex(this._ButtonUpdateStatus, 0);
         this._TabPageStatus.Controls.SetChildIndex(this._changeOfStateControl, 0);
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
         // _tabPageControlPoint
         // 
         resources.ApplyResources(this._tabPageControlPoint, "_tabPageControlPoint");
         this._tabPageControlPoint.BackColor = System.Drawing.Color.White;
         this._tabPageControlPoint.Controls.Add(this._actionControlPoint);
         this._tabPageControlPoint.Controls.Add(this._comboBoxOutput);
         this._tabPageControlPoint.Controls.Add(this._labelOutputControlPoint);
         this._tabPageControlPoint.Controls.Add(this._labelNameControlPoint);
         this._tabPageControlPoint.Controls.Add(this._labelOutput);
         this._tabPageControlPoint.Controls.Add(this._labelName);
         this._helpProvider.SetHelpKeyword(this._tabPageControlPoint, resources.GetString("_tabPageControlPoint.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._tabPageControlPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageControlPoint.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._tabPageControlPoint, resources.GetString("_tabPageControlPoint.HelpString"));
         this._tabPageControlPoint.Name = "_tabPageControlPoint";
         this._helpProvider.SetShowHelp(this._tabPageControlPoint, ((bool)(resources.GetObject("_tabPageControlPoint.ShowHelp"))));
         this._ToolTip.SetToolTip(this._tabPageControlPoint, resources.GetString("_tabPageControlPoint.ToolTip"));
         // 
         // _actionControlPoint
         // 
         resources.ApplyResources(this._actionControlPoint, "_actionControlPoint");
         this._actionControlPoint.Command = 0;
         this._actionControlPoint.EnableAutoResize = false;
         this._helpProvider.SetHelpKeyword(this._actionControlPoint, resources.GetString("_actionControlPoint.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._actionControlPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_actionControlPoint.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._actionControlPoint, resources.GetString("_actionControlPoint.HelpString"));
         this._actionControlPoint.Name = "_actionControlPoint";
         this._actionControlPoint.OffTime = 0;
         this._actionControlPoint.OnTime = 0;
         this._actionControlPoint.Repeat = 0;
         this._actionControlPoint.SelectedValue = null;
         this._actionControlPoint.ShowExecuteButton = true;
         this._helpProvider.SetShowHelp(this._actionControlPoint, ((bool)(resources.GetObject("_actionControlPoint.ShowHelp"))));
         this._ToolTip.SetToolTip(this._actionControlPoint, resources.GetString("_actionControlPoint.ToolTip"));
         // 
         // _comboBoxOutput
         // 
         resources.ApplyResources(this._comboBoxOutput, "_comboBoxOutput");
         this._helpProvider.SetHelpKeyword(this._comboBoxOutput, resources.GetString("_comboBoxOutput.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._comboBoxOutput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxOutput.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._comboBoxOutput, resources.GetString("_comboBoxOutput.HelpString"));
         this._comboBoxOutput.Name = "_comboBoxOutput";
         this._helpProvider.SetShowHelp(this._comboBoxOutput, ((bool)(resources.GetObject("_comboBoxOutput.ShowHelp"))));
         this._comboBoxOutput.TabStop = false;
         this._ToolTip.SetToolTip(this._comboBoxOutput, resources.GetString("_comboBoxOutput.ToolTip"));
         // 
         // _labelOutputControlPoint
         // 
         resources.ApplyResources(this._labelOutputControlPoint, "_labelOutputControlPoint");
         this._helpProvider.SetHelpKeyword(this._labelOutputControlPoint, resources.GetString("_labelOutputControlPoint.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._labelOutputControlPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelOutputControlPoint.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._labelOutputControlPoint, resources.GetString("_labelOutputControlPoint.HelpString"));
         this._labelOutputControlPoint.Name = "_labelOutputControlPoint";
         this._helpProvider.SetShowHelp(this._labelOutputControlPoint, ((bool)(resources.GetObject("_labelOutputControlPoint.ShowHelp"))));
         this._ToolTip.SetToolTip(this._labelOutputControlPoint, resources.GetString("_labelOutputControlPoint.ToolTip"));
         // 
         // _labelNameControlPoint
         // 
         resources.ApplyResources(this._labelNameControlPoint, "_labelNameControlPoint");
         this._helpProvider.SetHelpKeyword(this._labelNameControlPoint, resources.GetString("_labelNameControlPoint.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._labelNameControlPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelNameControlPoint.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._labelNameControlPoint, resources.GetString("_labelNameControlPoint.HelpString"));
         this._labelNameControlPoint.Name = "_labelNameControlPoint";
         this._helpProvider.SetShowHelp(this._labelNameControlPoint, ((bool)(resources.GetObject("_labelNameControlPoint.ShowHelp"))));
         this._ToolTip.SetToolTip(this._labelNameControlPoint, resources.GetString("_labelNameControlPoint.ToolTip"));
         this._labelNameControlPoint.UseMnemonic = false;
         // 
         // _labelOutput
         // 
         resources.ApplyResources(this._labelOutput, "_labelOutput");
         this._helpProvider.SetHelpKeyword(this._labelOutput, resources.GetString("_labelOutput.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._labelOutput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelOutput.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._labelOutput, resources.GetString("_labelOutput.HelpString"));
         this._labelOutput.Name = "_labelOutput";
         this._helpProvider.SetShowHelp(this._labelOutput, ((bool)(resources.GetObject("_labelOutput.ShowHelp"))));
         this._ToolTip.SetToolTip(this._labelOutput, resources.GetString("_labelOutput.ToolTip"));
         // 
         // _labelName
         // 
         resources.ApplyResources(this._labelName, "_labelName");
         this._helpProvider.SetHelpKeyword(this._labelName, resources.GetString("_labelName.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._labelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelName.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._labelName, resources.GetString("_labelName.HelpString"));
         this._labelName.Name = "_labelName";
         this._helpProvider.SetShowHelp(this._labelName, ((bool)(resources.GetObject("_labelName.ShowHelp"))));
         this._ToolTip.SetToolTip(this._labelName, resources.GetString("_labelName.ToolTip"));
         // 
         // _changeOfStateControl
         // 
         resources.ApplyResources(this._changeOfStateControl, "_changeOfStateControl");
         this._helpProvider.SetHelpKeyword(this._changeOfStateControl, resources.GetString("_changeOfStateControl.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this._changeOfStateControl, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_changeOfStateControl.HelpNavigator"))));
         this._helpProvider.SetHelpString(this._changeOfStateControl, resources.GetString("_changeOfStateControl.HelpString"));
         this._changeOfStateControl.Name = "_changeOfStateControl";
         this._helpProvider.SetShowHelp(this._changeOfStateControl, ((bool)(resources.GetObject("_changeOfStateControl.ShowHelp"))));
         this._changeOfStateControl.Status = 0;
         this._ToolTip.SetToolTip(this._changeOfStateControl, resources.GetString("_changeOfStateControl.ToolTip"));
         // 
         // _helpProvider
         // 
         resources.ApplyResources(this._helpProvider, "_helpProvider");
         // 
         // ControlPointActions
         // 
         resources.ApplyResources(this, "$this");
         this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
         this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
         this._helpProvider.SetHelpString(this, resources.GetString("$this.HelpString"));
         this.Name = "ControlPointActions";
         this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
         this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
         this._TabControlActions.ResumeLayout(false);
         this._TabPageStatus.ResumeLayout(false);
         ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
         this._tabPageControlPoint.ResumeLayout(false);
         this.ResumeLayout(false);

      }
      #endregion

      #region Protected Methods
      /// <summary>
      /// Releases the unmanaged resources used by the <see cref="T:System.Windows.Forms.Form"/> and optionally releases the managed resources.
      /// </summary>
      /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
      protected override void Dispose(bool disposing)
      {
         if (disposing)
         {
            // The button's Click event holds a delegate to this form, so the handler is removed
            // before disposal. Removing a handler that was never added, as with the other
            // constructors, does nothing.
            _actionControlPoint.ButtonExecute.Click -= _ButtonExecute_Click;
         }
         if (disposing && null != components)
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      /// <summary>
      /// Populate the controls with their values.
      /// </summary>
      /// <param name="name">Name of the control point</param>
      protected void PopulateControls(string name)
      {
         _labelNameControlPoint.Text = name;

         // Do not accept control point command identifiers other than those we support.
         // Secret tentative Control Point commands can lock us up in testing.
         int savedDefaultControlPointAction = 1;

         // If the configured text is not an integer, TryParse writes 0 into the out variable, so
         // the initial 1 is lost and the check below decides the value.
         int.TryParse(
            ConfigValue.ReadValue("DefaultControlPointAction", "1"),
            out savedDefaultControlPointAction);

         // Any value that matches none of the four supported command constants, including a failed
         // parse, falls back to ControlPointCommandOff.
         if ((savedDefaultControlPointAction != Constant.ControlPointCommandOff)
            && (savedDefaultControlPointAction != Constant.ControlPointCommandOn)
            && (savedDefaultControlPointAction != Constant.ControlPointCommandPulse)
            && (savedDefaultControlPointAction != Constant.ControlPointCommandRepeat))
         {
            // Control point command identifier is not supported.
            savedDefaultControlPointAction = Constant.ControlPointCommandOff;
         }

         // Fills the command selector from the ControlPointCommand lookup table, using the named
         // columns, and preselects the checked default.
         _actionControlPoint.InitializeControl(
            LookupTable.ControlPointCommand,
            "Name",
            "ID",
            "Description",
            savedDefaultControlPointAction);
      }

      /// <summary>
      /// Executes the control point command on/off/pulse/repeat.
      /// Returns whether the command was queued.
      /// </summary>
      protected virtual bool Execute()
      {
         // Stays false when the selected command matches no case, so nothing is sent and the
         // caller gets false.
         bool queued = false;
         short cpCommand = _actionControlPoint.Command;

         switch (cpCommand)
         {
            case Constant.ControlPointCommandOff:
               // Each case first sends a user action transaction for the panel and index, then
               // queues the real command through _Asi. Only the _Asi result sets queued.
               AccessBO.SendUserActionTransaction(
                  _controlPoint.SCP_ID,
                  _controlPoint.MercuryIndex,
                  SCPUserCommand.ControlPointOff,
                  MercurySCPTransSrcType.ControlPoint,
                  null,
                  string.Empty,
                  null);
               queued = _Asi.ControlPointOff(_controlPoint.ControlPoint_ID, _ResultHandler);
               break;

            case Constant.ControlPointCommandOn:
               AccessBO.SendUserActionTransaction(
                  _controlPoint.SCP_ID,
                  _controlPoint.MercuryIndex,
                  SCPUserCommand.ControlPointOn,
                  MercurySCPTransSrcType.ControlPoint,
                  null,
                  string.Empty,
                  null);
               queued = _Asi.ControlPointOn(_controlPoint.ControlPoint_ID, _ResultHandler);
               break;

            case Constant.ControlPointCommandPulse:
               // Pulse needs only the on time from the action control.
               int cpOnTime = _actionControlPoint.OnTime;
               AccessBO.SendUserActionTransaction(
                  _controlPoint.SCP_ID,
                  _controlPoint.MercuryIndex,
                  SCPUserCommand.ControlPointPulse,
                  MercurySCPTransSrcType.ControlPoint,
                  null,
                  string.Empty,
                  null);
               queued = _Asi.ControlPointPulse(_controlPoint.ControlPoint_ID, cpOnTime, _ResultHandler);
               break;

            case Constant.ControlPointCommandRepeat:
               int cpOnTimeRepeat = _actionControlPoint.OnTime;
               int cpOffTime = _actionControlPoint.OffTime;
               int cpRepeatCount = _actionControlPoint.Repeat;
               AccessBO.SendUserActionTransaction(
                  _controlPoint.SCP_ID,
                  _controlPoint.MercuryIndex,
                  SCPUserCommand.ControlPointPulse,
                  MercurySCPTransSrcType.ControlPoint,
                  null,
                  string.Empty,
                  null);
               // Repeat passes on time, off time and repeat count, all read from the action
               // control just before sending.
               queued = _Asi.ControlPointRepeatPulse(
                  _controlPoint.ControlPoint_ID,
                  cpOnTimeRepeat,
                  cpOffTime,
                  cpRepeatCount,
                  _ResultHandler);
               break;
         }
         return queued;

      }

      /// <summary>
      /// Sets the action image index.
      /// </summary>
      protected override void SetActionImageIndex()
      {
         _LabelImage.ImageIndex = _controlPoint.DefaultIcon;
      }

      /// <summary>
      /// Loads the controls.
      /// </summary>
      /// <exception cref="TelmeVan.Data.AccessUIException"></exception>
      protected override void LoadControls()
      {
         try
         {
            // Asks for the control point outputs available on this point's panel; the point's
            // current Output_ID is passed as well.
            DataSet output = Lookup.GetAvailablePoints(
               _controlPoint.SCP_ID,
               Constant.LookupControlPoint,
               _controlPoint.Output_ID);

            // DisplayMember and ValueMember are set before DataSource, so the binding uses these
            // columns from the start.
            _comboBoxOutput.DisplayMember = "Name";
            _comboBoxOutput.ValueMember = "Output_ID";
            _comboBoxOutput.DataSource = output.Tables[0].DefaultView;

            // If _controlPoint.Output_ID does not
            // exists among the select group of outputIDs (Left for AP's,
            // Right for CID2's) avoid setting the _comboBoxOutput.SelectedItem
            if (_controlPoint.Output_ID != -1 && _comboBoxOutput.Items.Count > 0)
            {
               foreach (DataRowView item in _comboBoxOutput.Items)
               {
                  // The loop does not stop at a match, so if several rows share the ID the last
                  // one is selected.
                  if (Convert.ToInt16(item["Output_ID"]) == _controlPoint.Output_ID)
                  {
                     _comboBoxOutput.SelectedItem = item;
                  }
               }
            }

            // With an empty output list SelectedItem is null, and indexing drv throws. The general
            // catch below wraps that error.
            DataRowView drv = (DataRowView)(_comboBoxOutput.SelectedItem);
            _labelOutputControlPoint.Text = Convert.ToString(drv["Name"]);

            _mapStatusToDescription = new Dictionary<short, string>();

            DataTable changeOfStateStates = Lookup.GetDataTableLookup("ID_ChangeOfStateStatusRead");

            foreach (DataRow item in changeOfStateStates.Rows)
            {
               // Add throws on a duplicate ChangeOfState_ID, which also ends up in the general
               // catch.
               short changeOfStateID = Convert.ToInt16(item["ChangeOfState_ID"]);
               string description = Convert.ToString(item["Description"]);
               _mapStatusToDescription.Add(changeOfStateID, description);
            }

            // Runs last, after the output and status data have loaded without error.
            PopulateControls(_controlPoint.Name);

         }
         // This catch block will handle Data exceptions from the AccessBO,
         // this is often a SQLException.
         catch (IDDataException exIDData)
         {
            // The handler decides: true rethrows the original exception with its stack, false
            // swallows it and leaves the form partly loaded.
            if (AppContext.One.ExHandler.Handle(exIDData)) throw;
         }
         // This is a catch all block to wrap unknown errors into an AccessUIException
         catch (Exception ex)
         {
            // Unknown errors are traced, then wrapped with the load-failure message before the
            // handler decides whether to throw the wrapper.
            ex.WriteToTrace();
            AccessUIException exUI = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
            if (AppContext.One.ExHandler.Handle(exUI)) throw exUI;
         }
      }


      /// <summary>
      ///     Returns the filter criteria for Relay status requests.
      /// </summary>
      /// <returns></returns>
      protected override Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
      {
         // Matches only control point reports whose panel ID and source index are this point's;
         // both are cast to short to fit the filter.
         Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec filter
            = new Access.Eventing.HardwareStatusing.AccessHardwareStatusFilterSpec();
         filter.AddReplyType(MercurySCPReplyType.ControlPointReport);
         filter.AddPanelID((short)_controlPoint.SCP_ID);
         filter.AddSourceID((short)_controlPoint.MercuryIndex);
         return filter;
      }

      /// <summary>
      /// Requests the status of the control point from its panel.
      /// </summary>
      protected override void IssueHardwareStatusRequest()
      {
         // Asks the panel for one status record, starting at this point's index. Convert.ToInt16
         // throws if either value is outside the short range.
         _Asi.StatusRequestControlPoint(
            Convert.ToInt16(_controlPoint.SCP_ID),
            Convert.ToInt16(_controlPoint.MercuryIndex),
            STATUS_CP_REQUEST_COUNT);
      }


      /// <summary>
      /// Determines whether the reply type is a control point report.
      /// </summary>
      /// <param name="replyType"></param>
      /// <returns></returns>
      protected override bool ValidReportType(MercurySCPReplyType replyType)
      {
         return replyType == MercurySCPReplyType.ControlPointReport;
      }

      /// <summary>
      ///     Handles the Relay status report, decomposes the report, and
      ///     calls the appropriate methods to update the UI.
      /// </summary>
      /// <param name="report">
      ///     An instance of the Relay Status Report
      /// </param>
      protected override void HandleHardwareStatusReport(
         Access.Common.ReplyClasses.SCPReplyStatusReportBase report)
      {
         // The direct cast assumes the report is an SCPReplySrControlPoint; any other report type
         // throws InvalidCastException.
         Access.Common.ReplyClasses.SCPReplySrControlPoint replySrControlPoint
            = (Access.Common.ReplyClasses.SCPReplySrControlPoint)report;

         // A single entry is expected because the request asked for one record. A null list or any
         // other count leaves the displayed status unchanged.
         if (replySrControlPoint.StatusReturnList != null
            && replySrControlPoint.StatusReturnList.Count == 1)
         {
            _changeOfStateControl.Status = replySrControlPoint.StatusReturnList[0].Status;
         }
      }
      #endregion

      #region Events
      #region Execute Button
      /// <summary>
      /// Method called when the execute button is clicked.
      /// </summary>
      /// <param name="sender">The object that originally submitted the event.</param>
      /// <param name="e">The input arguments to the event, in generic EventArgs or descendent form.</param>
      /// <exception cref="TelmeVan.Data.AccessUIException">A UI exception wrapped around 
      /// the original exception (if the original exception was not a UI exception).</exception>
      protected void _ButtonExecute_Click(object sender, EventArgs e)
      {
         try
         {
            Boolean validate = true;

            // If validation fails nothing is prepared or sent.
            validate = _actionControlPoint.ValidateValues();
            if (validate)
            {
               PrepareCommandExecution();

               // Execute returns false when the command was not queued or was unknown.
               // FinalizeCommandExecution receives that flag.
               bool execOk = Execute();

               FinalizeCommandExecution(execOk);
            }
         }
         // This is a catch all block to wrap unknown errors into an AccessUIException
         catch (Exception ex)
         {
            // Any exception from validation, preparation or sending goes to the handler and then
            // HandleCommandExecutionError. It is not rethrown here.
            AppContext.One.ExHandler.Handle(ex);
            HandleCommandExecutionError();
         }
      }

      #endregion
      #endregion
   }
}
