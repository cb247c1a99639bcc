/*
 * Provides a Windows Forms action dialog for one monitor point, where the user can mask or unmask
 * the point and see its live state. The three-argument constructor stores the point, registers the
 * execute button and attaches its click handler. LoadControls then fills the name and input
 * displays from a lookup query. Clicking execute runs the base class's prepare, execute and
 * finalize steps around the mask request. The status tab is fed through base-class hooks that
 * build a reply filter, issue a request, check the reply type and apply the returned state. The
 * shorter constructors leave _monitorPoint null, so every member that reads it needs the
 * three-argument constructor.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using Diagnostics = System.Diagnostics;
using System.Diagnostics.CodeAnalysis;

using TelmeVan;
using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.AccessUI.Controls;
using TelmeVan.Configuration;
using TelmeVan.Common.ReportSupport;

namespace TelmeVan.AccessUI
{
  public class MonitorPointActions : HardwareStatusBase
  {
    #region ControlRegion

    private System.ComponentModel.IContainer components;

    private System.Windows.Forms.TabPage _tabPageMonitorPoint;
    private System.Windows.Forms.ComboBox _comboBoxInput;
    protected System.Windows.Forms.Label _labelNameMonitorPoint;
    protected System.Windows.Forms.Label _labelInput;
    protected ActionMaskControl _actionMaskControlMonitorPoint;
    protected System.Windows.Forms.Label _labelInputMonitorPoint;
    private ChangeOfStateControl _changeOfStateControl;
    private HelpProvider _helpProvider;
    private Label _labelName;

    #endregion

    #region public_MonitorPointActions_private_variables
    /// <summary>
    /// Count passed to StatusRequestMonitorPoint, asking for status of exactly one point.
    /// </summary>
    private const short STATUS_MP_REQUEST_COUNT = 1;
    /// <summary>
    /// Set only by the three-argument constructor and never reassigned afterwards.
    /// </summary>
    MonitorPoint _monitorPoint;

    #endregion

    #region IDisposable interface implementation
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
         // Detaches the handler attached in the three-argument constructor, so the action mask
         // control stops holding a reference to this form.
         _actionMaskControlMonitorPoint.ButtonExecute.Click -= new System.EventHandler(_ButtonExecute_Click);
      }
      if( disposing && (components != null) )
      {
        components.Dispose();
      }
      base.Dispose( disposing );
    }
    #endregion

    #region InitializeComponent

    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources =
        new System.ComponentModel.ComponentResourceManager(typeof( MonitorPointActions ) );
      this._tabPageMonitorPoint = new System.Windows.Forms.TabPage();
      this._labelInputMonitorPoint = new System.Windows.Forms.Label();
      this._comboBoxInput = new System.Windows.Forms.ComboBox();
      this._labelNameMonitorPoint = new System.Windows.Forms.Label();
      this._labelInput = new System.Windows.Forms.Label();
      this._labelName = new System.Windows.Forms.Label();
      this._actionMaskControlMonitorPoint = new ActionMaskControl();
      this._changeOfStateControl = new TelmeVan.AccessUI.Controls.ChangeOfStateControl();
      this._helpProvider = new System.Windows.Forms.HelpProvider();
      this._TabControlActions.SuspendLayout();
      this._TabPageStatus.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
      this._tabPageMonitorPoint.SuspendLayout();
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
      this._TabControlActions.Controls.Add(this._tabPageMonitorPoint);
      this._helpProvider.SetHelpKeyword(this._TabControlActions, resources.GetString("_TabControlActions.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._TabControlActions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlActions.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._TabControlActions, resources.GetString("_TabControlActions.HelpString"));
      this._helpProvider.SetShowHelp(this._TabControlActions, ((bool)(resources.GetObject("_TabControlActions.ShowHelp"))));
      this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
      this._TabControlActions.Controls.SetChildIndex(this._tabPageMonitorPoint, 0);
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
      // _tabPageMonitorPoint
      // 
      resources.ApplyResources(this._tabPageMonitorPoint, "_tabPageMonitorPoint");
      this._tabPageMonitorPoint.BackColor = System.Drawing.Color.White;
      this._tabPageMonitorPoint.Controls.Add(this._labelInputMonitorPoint);
      this._tabPageMonitorPoint.Controls.Add(this._comboBoxInput);
      this._tabPageMonitorPoint.Controls.Add(this._labelNameMonitorPoint);
      this._tabPageMonitorPoint.Controls.Add(this._labelInput);
      this._tabPageMonitorPoint.Controls.Add(this._labelName);
      this._tabPageMonitorPoint.Controls.Add(this._actionMaskControlMonitorPoint);
      this._helpProvider.SetHelpKeyword(this._tabPageMonitorPoint, resources.GetString("_tabPageMonitorPoint.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._tabPageMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_tabPageMonitorPoint.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._tabPageMonitorPoint, resources.GetString("_tabPageMonitorPoint.HelpString"));
      this._tabPageMonitorPoint.Name = "_tabPageMonitorPoint";
      this._helpProvider.SetShowHelp(this._tabPageMonitorPoint, ((bool)(resources.GetObject("_tabPageMonitorPoint.ShowHelp"))));
      this._ToolTip.SetToolTip(this._tabPageMonitorPoint, resources.GetString("_tabPageMonitorPoint.ToolTip"));
      // 
      // _labelInputMonitorPoint
      // 
      resources.ApplyResources(this._labelInputMonitorPoint, "_labelInputMonitorPoint");
      this._helpProvider.SetHelpKeyword(this._labelInputMonitorPoint, resources.GetString("_labelInputMonitorPoint.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._labelInputMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelInputMonitorPoint.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._labelInputMonitorPoint, resources.GetString("_labelInputMonitorPoint.HelpString"));
      this._labelInputMonitorPoint.Name = "_labelInputMonitorPoint";
      this._helpProvider.SetShowHelp(this._labelInputMonitorPoint, ((bool)(resources.GetObject("_labelInputMonitorPoint.ShowHelp"))));
      this._ToolTip.SetToolTip(this._labelInputMonitorPoint, resources.GetString("_labelInputMonitorPoint.ToolTip"));
      // 
      // _comboBoxInput
      // 
      resources.ApplyResources(this._comboBoxInput, "_comboBoxInput");
      this._helpProvider.SetHelpKeyword(this._comboBoxInput, resources.GetString("_comboBoxInput.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._comboBoxInput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_comboBoxInput.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._comboBoxInput, resources.GetString("_comboBoxInput.HelpString"));
      this._comboBoxInput.Name = "_comboBoxInput";
      this._helpProvider.SetShowHelp(this._comboBoxInput, ((bool)(resources.GetObject("_comboBoxInput.ShowHelp"))));
      this._ToolTip.SetToolTip(this._comboBoxInput, resources.GetString("_comboBoxInput.ToolTip"));
      // 
      // _labelNameMonitorPoint
      // 
      resources.ApplyResources(this._labelNameMonitorPoint, "_labelNameMonitorPoint");
      this._helpProvider.SetHelpKeyword(this._labelNameMonitorPoint, resources.GetString("_labelNameMonitorPoint.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._labelNameMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelNameMonitorPoint.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._labelNameMonitorPoint, resources.GetString("_labelNameMonitorPoint.HelpString"));
      this._labelNameMonitorPoint.Name = "_labelNameMonitorPoint";
      this._helpProvider.SetShowHelp(this._labelNameMonitorPoint, ((bool)(resources.GetObject("_labelNameMonitorPoint.ShowHelp"))));
      this._ToolTip.SetToolTip(this._labelNameMonitorPoint, resources.GetString("_labelNameMonitorPoint.ToolTip"));
      this._labelNameMonitorPoint.UseMnemonic = false;
      // 
      // _labelInput
      // 
      resources.ApplyResources(this._labelInput, "_labelInput");
      this._helpProvider.SetHelpKeyword(this._labelInput, resources.GetString("_labelInput.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._labelInput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelInput.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._labelInput, resources.GetString("_labelInput.HelpString"));
      this._labelInput.Name = "_labelInput";
      this._helpProvider.SetShowHelp(this._labelInput, ((bool)(resources.GetObject("_labelInput.ShowHelp"))));
      this._ToolTip.SetToolTip(this._labelInput, resources.GetString("_labelInput.ToolTip"));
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
      // _actionMaskControlMonitorPoint
      // 
      resources.ApplyResources(this._actionMaskControlMonitorPoint, "_actionMaskControlMonitorPoint");
      this._actionMaskControlMonitorPoint.EnableAutoResize = false;
      this._helpProvider.SetHelpKeyword(this._actionMaskControlMonitorPoint, resources.GetString("_actionMaskControlMonitorPoint.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._actionMaskControlMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_actionMaskControlMonitorPoint.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._actionMaskControlMonitorPoint, resources.GetString("_actionMaskControlMonitorPoint.HelpString"));
      this._actionMaskControlMonitorPoint.Mask = 1;
      this._actionMaskControlMonitorPoint.Name = "_actionMaskControlMonitorPoint";
      this._actionMaskControlMonitorPoint.ShowExecuteButton = true;
      this._helpProvider.SetShowHelp(this._actionMaskControlMonitorPoint, ((bool)(resources.GetObject("_actionMaskControlMonitorPoint.ShowHelp"))));
      this._ToolTip.SetToolTip(this._actionMaskControlMonitorPoint, resources.GetString("_actionMaskControlMonitorPoint.ToolTip"));
      // 
      // _changeOfStateControl
      // 
      resources.ApplyResources(this._changeOfStateControl, "_changeOfStateControl");
      this._helpProvider.SetHelpKeyword(this._changeOfStateControl, resources.GetString("_changeOfStateControl.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this._changeOfStateControl, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_changeOfStateControl.HelpNavigator"))));
      this._helpProvider.SetHelpString(this._changeOfStateControl, resources.GetString("_changeOfStateControl.HelpString"));
      this._changeOfStateControl.Name = "_changeOfStateControl";
      this._helpProvider.SetShowHelp(this._changeOfStateControl, ((bool)(resources.GetObject("_changeOfStateControl.ShowHelp"))));
      this._changeOfStateControl.Status = TelmeVan.Controls.MonitorPointActionStatus.Normal;
      this._ToolTip.SetToolTip(this._changeOfStateControl, resources.GetString("_changeOfStateControl.ToolTip"));
      // 
      // _helpProvider
      // 
      resources.ApplyResources(this._helpProvider, "_helpProvider");
      // 
      // MonitorPointActions
      // 
      resources.ApplyResources(this, "$this");
      this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
      this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
      this._helpProvider.SetHelpString(this, resources.GetString("$this.HelpString"));
      this.Name = "MonitorPointActions";
      this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
      this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
      this._TabControlActions.ResumeLayout(false);
      this._TabPageStatus.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
      this._tabPageMonitorPoint.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion

    #region public_MonitorPointActions_constructors

    #region public_MonitorPointActions()_default_constructor

    /// <summary>
    /// Default Constructor
    /// </summary>
    public MonitorPointActions()
    {
      InitializeComponent();
    }
    #endregion

    #region public_MonitorPointActions(IMainFormAccessMethods methods)
    /// <summary>
    /// Main form access methods Constructor
    /// </summary>
    /// <param name="methods">main form access methods</param>
    public MonitorPointActions( TelmeVan.Access.Common.IMainFormAccessMethods methods )
      : base( methods )
    {

      InitializeComponent();
    }
    #endregion

    #region public_MonitorPointActions(MonitorPoint monitorPoint, IMainFormAccessMethods methods)
    /// <summary>
    /// MonitorPoint Constructor. 
    /// Used to create a MonitorPoint Action Object to manually mask or unmask
    /// the MonitorPoint.
    /// </summary>
    /// <param name="monitorPoint">monitor point to act on</param>
    /// <param name="methods">main form access methods</param>
    [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
    [SuppressMessage("Microsoft.Globalization", "CA1303:DoNotPassLiteralsAsLocalizedParameters")]
    [System.ComponentModel.Localizable(false)]
    public MonitorPointActions( MonitorPoint monitorPoint, TelmeVan.Access.Common.IMainFormAccessMethods methods )
      : base( methods )
    {
      InitializeComponent();
      _monitorPoint = monitorPoint;
      // Registers the execute button in the base class's execute button list.
      _ExecuteButtons.Add( _actionMaskControlMonitorPoint.ButtonExecute );
      // Removing and re-adding the status tab moves it to the end of the tab collection, after the
      // monitor point tab added in InitializeComponent.
      _TabControlActions.TabPages.Remove( _TabPageStatus ); //remove for reindex
      _TabControlActions.TabPages.Add( _TabPageStatus );
      _actionMaskControlMonitorPoint.ButtonExecute.Click += new System.EventHandler( _ButtonExecute_Click );
      // Builds the help path from the startup folder and the UI culture name; culture "de-DE"
      // gives StartupPath\de-DE\IDentiHelp.chm.
      _helpProvider.HelpNamespace = Application.StartupPath + @"\" + System.Threading.Thread
        .CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
    }
    #endregion
    #endregion

    #region ActionTab_Methods

    #region ExecuteMaskMonitorPoint()
    /// <summary>
    /// Returns the result of MaskMonitorPoint, which the click handler passes to
    /// FinalizeCommandExecution; the logged transaction does not affect that result.
    /// </summary>
    private bool ExecuteMaskMonitorPoint()
    {
      switch( _actionMaskControlMonitorPoint.Mask )
        {
      case ( (int) MaskState.MASKED ):
        // Records a user action transaction for the point's panel and index before the mask
        // request; a Mask value matching neither enum case logs nothing but still sends the
        // request.
        AccessBO.SendUserActionTransaction( _monitorPoint.SCP_ID,
          _monitorPoint.MercuryIndex,
          Convert.ToInt16( MonitorPointActionType.MASK ),
          MercurySCPTransSrcType.STS_MONITORPOINT,
          null, "", null );
        break;
      case ( (int) MaskState.UNMASKED ):
        AccessBO.SendUserActionTransaction( _monitorPoint.SCP_ID,
          _monitorPoint.MercuryIndex,
          Convert.ToInt16( MonitorPointActionType.UNMASK ),
          MercurySCPTransSrcType.STS_MONITORPOINT,
          null, "", null );
        break;
      }

      // Convert.ToBoolean sends any nonzero Mask as true and zero as false; InitializeComponent
      // starts Mask at 1.
      bool success = _Asi.MaskMonitorPoint( _monitorPoint.MonitorPoint_ID,
        Convert.ToBoolean( _actionMaskControlMonitorPoint.Mask ), _ResultHandler );
      return success;
    }
    #endregion

    #region SetActionImageIndex()

    protected override void SetActionImageIndex()
    {
      // Shows the point's own default icon instead of a fixed image.
      _LabelImage.ImageIndex = _monitorPoint.DefaultIcon;
    }
    #endregion 

    #region LoadControls()
    /// <summary>
    /// LoadControls method
    /// </summary>
    protected override void LoadControls()
    {
      try
      {
        // Set the display of the Name.
        _labelNameMonitorPoint.Text = _monitorPoint.Name;
        // Binds the first table's default view, so each combo item is a DataRowView showing Name
        // with Input_ID as its value.
        DataSet ds = Lookup.GetAvailablePoints( _monitorPoint.SCP_ID,
                      0,
                      _monitorPoint.Input_ID );
        _comboBoxInput.DisplayMember = "Name";
        _comboBoxInput.ValueMember = "Input_ID";
        _comboBoxInput.DataSource = ds.Tables[0].DefaultView;
        // If any of the defaults exist apply them; otherwise do nothing
        if( _comboBoxInput.Items.Count > 0 )
        {
          // Checks every row, so if several rows share the point's Input_ID the last one stays
          // selected; if none match, the selection stays as data binding left it.
          foreach( DataRowView row in _comboBoxInput.Items )
          {
            if( Convert.ToInt16( row["Input_ID"], 
                System.Globalization.CultureInfo.CurrentCulture ) 
                == _monitorPoint.Input_ID )
            {
              _comboBoxInput.SelectedItem = row;
            }
          }
        }
        // Set the display of the Input Name
        DataRowView drvSel = ( DataRowView ) _comboBoxInput.SelectedItem;
        // With no rows, drvSel is null and indexing it throws, which the general handler below
        // catches.
        _labelInputMonitorPoint.Text = Convert.ToString( drvSel["Name"], 
                                        System.Globalization.CultureInfo.CurrentCulture );
      }
      catch( IDDataException id )
      {
        // Handle's return value decides whether to rethrow; when it returns false the exception is
        // swallowed and the controls may be only partly filled.
        if( AppContext.One.ExHandler.Handle( id ) )
          throw;
      }
      catch( Exception ex )
      {
        ex.WriteToTrace();
        // Wraps any other failure in a load-failure AccessUIException after tracing the original,
        // keeping it as the inner exception.
        AccessUIException iex = new
          AccessUIException( Constant.ExceptionFailAccessBoActionLoad, ex );
        if( AppContext.One.ExHandler.Handle( iex ) )
          throw iex;
      }
    } // end LoadControls
    #endregion

    #endregion

    #region  IHardwareStatus members

    /// <summary>
    /// Builds the AccessHardwareStatusFilterSpec for Hardware Status Reports
    /// </summary>
    /// <returns>the request event filter</returns>
    protected override AccessHardwareStatusFilterSpec
      BuildHardwareStatusRequestFilter()
    {
      // Monitor Point Status
      AccessHardwareStatusFilterSpec mpSpec =
        new AccessHardwareStatusFilterSpec();
      // Limits replies to monitor point status reports from this point's panel and this point's
      // index on that panel.
      mpSpec.AddReplyType( MercurySCPReplyType.SR_MONITORPOINT );
      mpSpec.AddPanelID( (short)_monitorPoint.SCP_ID );
      mpSpec.AddSourceID( (short)_monitorPoint.MercuryIndex );

      return mpSpec;
    }

    /// <summary>
    /// Issues the Hardware Status Request.
    /// </summary>
    protected override void IssueHardwareStatusRequest()
    {
      // Convert.ToInt16 throws OverflowException for ids outside the short range.
      _Asi.StatusRequestMonitorPoint( Convert.ToInt16( _monitorPoint.SCP_ID ),
        Convert.ToInt16( _monitorPoint.MercuryIndex ), STATUS_MP_REQUEST_COUNT );
    }

    /// <summary>
    /// Validates the hardware status report type.
    /// </summary>
    /// <param name="replyType">hardware reply type to test</param>
    /// <returns>whether or not the reply is valid for this instance</returns>
    protected override bool ValidReportType( MercurySCPReplyType replyType )
    {
      bool valid = ( MercurySCPReplyType.SR_MONITORPOINT == replyType );
      return valid;
    }

    /// <summary>
    /// Handles the hardware status report.
    /// </summary>
    /// <param name="report">the hardware status report</param>
    protected override void HandleHardwareStatusReport
      ( TelmeVan.Access.Common.ReplyClasses.SCPReplyStatusReportBase report )
    {
      // The cast throws InvalidCastException if the report is not a monitor point status reply.
      TelmeVan.Access.Common.ReplyClasses.SCPReplySrMonitorPoint status
        = (TelmeVan.Access.Common.ReplyClasses.SCPReplySrMonitorPoint)report;

      // Only a list with exactly one entry updates the control; null, empty or multi-entry lists
      // leave the shown state unchanged.
      if( status.StatusReturnList != null && status.StatusReturnList.Count == 1 )
      {
        _changeOfStateControl.Status = status.StatusReturnList[0].Status;
      }
    }
    #endregion

    #region button_event_handlers

    /// <summary>
    /// On an exception anywhere in the sequence, FinalizeCommandExecution is skipped and
    /// HandleCommandExecutionError runs after the error is handed to the application handler.
    /// </summary>
    private void _ButtonExecute_Click( object sender, EventArgs e )
    {
      try
      {
        PrepareCommandExecution();
        bool success = ExecuteMaskMonitorPoint();
        FinalizeCommandExecution( success );
      }
      catch( Exception ex )
      {
        AppContext.One.ExHandler.Handle( ex );
        HandleCommandExecutionError();
      }
    }
    #endregion
  } //end public class MonitorPointActions : HardwareStatusBase
} //end namespace TelmeVan.AccessUI
