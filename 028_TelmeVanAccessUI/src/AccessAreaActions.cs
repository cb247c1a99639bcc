/*
 * Builds a Windows Forms action panel for one access area: a modify tab sends an area command with
 * an occupancy count, and a status tab shows occupancy counts and status flags for a chosen panel.
 * LoadControls fills the area name, the panel list and the flag captions from lookup data. Picking
 * a panel, or starting a status update, validates the choice, subscribes to area replies for that
 * panel and asks for one status report. The reply arrives through
 * client_HardwareStatusEventReceived, which moves itself onto the UI thread, unsubscribes, and
 * fills the text boxes and checkboxes.
 */
using System;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using TelmeVan.CustomValidation;
using TelmeVan.Data;
using TelmeVan.Extensions;
using TelmeVan.LookupTables;

using TelmeVan.Access;
using TelmeVan.Access.Common;
using TelmeVan.Access.Eventing;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Access.Common.ReplyClasses;

namespace TelmeVan.AccessUI
{
	public class AccessAreaActions : HardwareStatusBase
	{
		#region constants

		/// <summary>
		/// Report count passed with each area status request, so each panel selection asks for a
		/// single report.
		/// </summary>
		private const short STATUS_AREA_REQUEST_COUNT = 1;

		#endregion

		#region data

		/// <summary>
		/// Area shown and acted on; its ID is narrowed to short for every command and status
		/// request.
		/// </summary>
		private AccessArea _AccessArea;
        private System.ComponentModel.IContainer components;
        private TabPage _TabPageAccessArea;
        private Label _LabelAccessAreaName;
        private TelmeVan.AccessUI.Controls.ActionModifyAccessArea _ActionModifyAccessArea;
        private Label _LabelPanel;
        private ComboBox _ComboBoxPanel;
        private TextBox _TextBoxOccupancyCountSpecial;
        private TextBox _TextBoxOccupancyCountStandard;
        private Label _LabelOccupancyCountSpecial;
        private Label _LabelOccupancyCountStandard;
        private Label _LabelAreaStatus;
        private CustomValidator _CustomValidatorPanel;
        private Label _Label2;
        private Label _Label1;
        private CheckBox _CheckBox3;
        private CheckBox _CheckBox2;
        private CheckBox _CheckBox1;
        private Label _Label3;
        private Label _Label4;
        private CheckBox _CheckBox4;
        private HelpProvider helpProvider1;
        private Label _LabelName;

		#endregion

		#region constructors
        /// <summary>
        /// Only builds the controls; it stores no area and does not wire the modify button, unlike
        /// the other constructor.
        /// </summary>
        public AccessAreaActions(IMainFormAccessMethods methods)
			: base(methods)
		{
			InitializeComponent();
        }

        [Localizable(false)]
		public AccessAreaActions(AccessArea accessArea,IMainFormAccessMethods methods)
			: base(methods)
		{
			InitializeComponent();

			_AccessArea = accessArea;

			// Registers the modify control's button in the base class's execute-button list.
			_ExecuteButtons.Add(_ActionModifyAccessArea.ButtonExecute);

			// Removing and re-adding the status tab moves it to the last position in the tab
			// control.
			_TabControlActions.TabPages.Remove(_TabPageStatus);
			_TabControlActions.TabPages.Add(_TabPageStatus);

            // NOTE: Make sure to remove event handler in Dispose method.
			_ActionModifyAccessArea.ButtonExecute.Click += new EventHandler(_ButtonModifyArea_Click);


			// The help file path is the startup folder, then a subfolder named for the current UI
			// culture, then the help file.
			helpProvider1.HelpNamespace = Application.StartupPath + @"\" + System.Threading.Thread.CurrentThread.CurrentUICulture.Name + @"\IDentiHelp.chm";
        }
		#endregion

		#region command methods

		private bool ExecuteModifyAreaCommand()
		{
			// Convert.ToInt16 throws if the selected value is outside the short range; the
			// caller's catch turns that into a command error.
			short desiredCommand = Convert.ToInt16(_ActionModifyAccessArea.SelectedValue);
			int occupancyCount = _ActionModifyAccessArea.OccupancyCount;

			// The result is whether the request was submitted, not whether the command succeeded;
			// the outcome arrives later through _ResultHandler.
			bool serviceSubmitted =
				_Asi.AccessAreaModifyAreaCommand(Convert.ToInt16(_AccessArea.AccessArea_ID),
				                                 desiredCommand,
                                                 occupancyCount,
				                                 _ResultHandler);

			return serviceSubmitted;
		}

		#endregion

		#region IDisposable

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void
		Dispose(bool disposing)
		{
			if (disposing)
			{
				// Detaches the click handler added in the constructor before the controls are
				// released.
				_ActionModifyAccessArea.ButtonExecute.Click -= _ButtonModifyArea_Click;

				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#endregion


		protected override void SetActionImageIndex()
		{
			_LabelImage.ImageIndex = _AccessArea.DefaultIcon;
		}


		///<summary>
		///Load the data into the form fields.
		///</summary>
		protected override void LoadControls()
		{
			try
			{
				_LabelAccessAreaName.Text = _AccessArea.Name;

				_ActionModifyAccessArea.InitializeControl();

				// The panel combo box shows each row's Name and yields its SCP_ID, which the
				// validator and status request read back.
				DataSet panelsAssociatedWithAreaDataSet =
					Lookup.GetPanelsAssociatedWithArea(_AccessArea.AccessArea_ID);

				// Bind the datasource to the control
				_ComboBoxPanel.ValueMember = "SCP_ID";
				_ComboBoxPanel.DisplayMember = "Name";
				_ComboBoxPanel.DataSource = panelsAssociatedWithAreaDataSet.Tables[0].DefaultView;

				Label[] flagLabels = new Label[] { _Label1, _Label2, _Label3, _Label4 };
				CheckBox[] flagCheckboxes = new CheckBox[] { _CheckBox1, _CheckBox2, _CheckBox3, _CheckBox4 };

				// Pairs each status flag lookup entry by index with the matching label and
				// checkbox; the checkbox Tag keeps the flag ID that the status handler tests
				// against the reply.
				for (int i = 0; i < LookupTable.AreaStatusFlag.Length; i++)
				{
					IDDescriptionLookupTable areaStatusFlag = LookupTable.AreaStatusFlag[i];
					flagLabels[i].Text = areaStatusFlag.Description;
					flagCheckboxes[i].Tag = areaStatusFlag.ID;
				}
			}
			catch (IDDataException e)
			{
				// Data errors go straight to the shared handler; other errors are traced and
				// wrapped first, and either is rethrown only when the handler returns true.
				if (AppContext.One.ExHandler.Handle(e))
					throw;
			}
			catch (Exception e)
			{
				e.WriteToTrace();
				AccessUIException newException =
					new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, e);
				if (AppContext.One.ExHandler.Handle(newException))
					throw newException;
			}
		}


		protected override void DetermineCommandSuccess(MercuryCmdManager manager, MercuryCmdManagerAsyncState state)
		{
			ActionCommandStatus actionCommandStatus =
				new ActionCommandStatus(manager, state);

			actionCommandStatus.ShowDialog();
		}


		protected override void UpdateStatusStart()
		{
			// Reuses the panel selection handler so starting an update follows the same
			// subscribe-and-request path as choosing a panel.
			_ComboBoxPanel_SelectedIndexChanged(null,null);
		}


		protected override void UpdateStatusStop()
		{
			if (_Asi != null)
			{
				if (_Asi.EventClient.IsAvailable)
				{
					AccessEventSelfPacedClient client =
						(AccessEventSelfPacedClient)_Asi.EventClient;
					client.HardwareStatusEventReceived -= client_HardwareStatusEventReceived;
				}
			}
		}

		private void _ButtonModifyArea_Click(object sender, EventArgs e)
		{
			try
			{
				// If validation throws, this stays false and no command is sent.
				bool allValuesValid = false;

				try
				{
					allValuesValid = _ActionModifyAccessArea.ValidateValues();
				}
				catch (Exception exception)
				{
					AppContext.One.ExHandler.Handle(exception);
					HandleValidationDialogError();
				}

				if (allValuesValid)
				{
					// Preparation, submission and finalization run in this order;
					// FinalizeCommandExecution is given the submitted flag.
					PrepareCommandExecution();

					bool serviceSubmitted = ExecuteModifyAreaCommand();

					FinalizeCommandExecution(serviceSubmitted);
				}
			}
			catch (Exception exception)
			{
				AppContext.One.ExHandler.Handle(exception);
				HandleCommandExecutionError();
			}
		}



		private void _ComboBoxPanel_SelectedIndexChanged(object sender, EventArgs e)
		{
			_CustomValidatorPanel.Validate();
			if (_CustomValidatorPanel.IsValid)
			{
				short scpID = Convert.ToInt16(_ComboBoxPanel.SelectedValue);

				// The validator already rejects -1; this branch logs when the event client is
				// unavailable.
				if (_Asi.EventClient.IsAvailable && scpID != -1)
				{
					AccessEventSelfPacedClient client =
						(AccessEventSelfPacedClient)_Asi.EventClient;

					// Make sure there are no existing event handlers attached before adding it
					client.HardwareStatusEventReceived -= client_HardwareStatusEventReceived;
					// Removing before adding keeps exactly one subscription of this handler,
					// however often the panel changes.
					client.HardwareStatusEventReceived += client_HardwareStatusEventReceived;

					// Subscribe for AccessAreaStatus
					AccessHardwareStatusFilterSpec filterSpec =
						new AccessHardwareStatusFilterSpec();

					filterSpec.AddReplyType(MercurySCPReplyType.SrArea);
					filterSpec.AddPanelID(scpID);

					// The filter limits events to area replies from the selected panel.
					client.SubscribeToHardwareStatusEvents(filterSpec);

					// Make initial Call to Update Status
					_Asi.StatusRequestAccessArea(
						scpID,
						Convert.ToInt16(_AccessArea.AccessArea_ID),
						STATUS_AREA_REQUEST_COUNT);	//build spurious event for initial report
				}
				else
				{
					AppContext.One.Logger.Log("Event Client Not Available.  Unable to receive access area report.");
				}
			}
			else
			{
				// Clear controls out
				_TextBoxOccupancyCountSpecial.Text = string.Empty;
				_TextBoxOccupancyCountStandard.Text = string.Empty;
			}
		}

		void client_HardwareStatusEventReceived(object sender, AccessHardwareStatusEventArgs args, AccessHardwareStatusEvent statusEvent)
		{
			// Events may come from another thread; Invoke re-enters this method on the UI thread
			// and waits for it.
			if (_ButtonUpdateStatus.InvokeRequired)
			{
				AccessHardwareStatusEventHandler d = new AccessHardwareStatusEventHandler(client_HardwareStatusEventReceived);
				_ButtonUpdateStatus.Invoke(d, new object[] { sender, args, statusEvent });
			}
			else
			{

				if (statusEvent.ReplyType == MercurySCPReplyType.SrArea)
				{
					if (_Asi.EventClient.IsAvailable)
					{
						AccessEventSelfPacedClient client =
							(AccessEventSelfPacedClient)_Asi.EventClient;

						// Unsubscribing after the first area reply means each request fills the
						// page once; a new selection or update subscribes again.
						client.HardwareStatusEventReceived -= client_HardwareStatusEventReceived;
					}

					SCPReplySrArea statusReport = (SCPReplySrArea)statusEvent.Reply.ReplyData;
					_TextBoxOccupancyCountStandard.Text = statusReport.StandardOccupancyCount.ToString();
					_TextBoxOccupancyCountSpecial.Text = statusReport.SpecialOccupancyCount.ToString();

					// Only checkboxes on the status page are set; labels and text boxes are
					// skipped.
					foreach (Control control in _TabPageStatus.Controls)
					{
						if (control is CheckBox)
						{
							CheckBox statusCheckBox = (CheckBox)control;

							int currentStatusFlag = Convert.ToInt32(statusCheckBox.Tag);

							// A zero flag cannot be tested by bit masking, so it is checked when
							// the whole map is below RequireMultiOccupancy (2). With a map of 1 it
							// is checked; with 3 it is not.
							if (currentStatusFlag == 0)
							{
								statusCheckBox.Checked =
									((currentStatusFlag | Convert.ToInt32(statusReport.StatusMap)) < Convert.ToInt32(AreaStatusFlag.RequireMultiOccupancy));
							}
							else
							{
								// Checked when every bit of the flag is set in the map. With a map
								// of 0x81 the flags 1 and 0x80 are checked and 2 is not.
								statusCheckBox.Checked =
									((currentStatusFlag & statusReport.StatusMap) == currentStatusFlag);
							} 
						}

					}
				}
			}
		}

		private void _CustomValidatorPanel_Validating(object sender, CustomValidator.ValidatingCancelEventArgs e)
		{
			try
			{
				short desiredID = Convert.ToInt16(_ComboBoxPanel.SelectedValue);

				// A selected value of -1 marks the selection invalid; the panel handler then
				// clears the occupancy boxes.
				e.Valid = !(desiredID == -1);
			}
			catch (Exception exception)
			{
				AppContext.One.ExHandler.Handle(exception);
				HandleValidationDialogError();
			}
		}

		#region Windows Form Designer generated code

        /// <summary>
        /// Creates the controls, applies localized layout, help and tooltip resources, and orders
        /// the child controls with SetChildIndex.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AccessAreaActions));
            this._TabPageAccessArea = new System.Windows.Forms.TabPage();
            this._ActionModifyAccessArea = new TelmeVan.AccessUI.Controls.ActionModifyAccessArea();
            this._LabelAccessAreaName = new System.Windows.Forms.Label();
            this._LabelName = new System.Windows.Forms.Label();
            this._LabelPanel = new System.Windows.Forms.Label();
            this._ComboBoxPanel = new System.Windows.Forms.ComboBox();
            this._LabelOccupancyCountStandard = new System.Windows.Forms.Label();
            this._LabelOccupancyCountSpecial = new System.Windows.Forms.Label();
            this._TextBoxOccupancyCountStandard = new System.Windows.Forms.TextBox();
            this._TextBoxOccupancyCountSpecial = new System.Windows.Forms.TextBox();
            this._LabelAreaStatus = new System.Windows.Forms.Label();
            this._CustomValidatorPanel = new TelmeVan.CustomValidation.CustomValidator();
            this._Label2 = new System.Windows.Forms.Label();
            this._Label1 = new System.Windows.Forms.Label();
            this._CheckBox3 = new System.Windows.Forms.CheckBox();
            this._CheckBox2 = new System.Windows.Forms.CheckBox();
            this._CheckBox1 = new System.Windows.Forms.CheckBox();
            this._Label3 = new System.Windows.Forms.Label();
            this._Label4 = new System.Windows.Forms.Label();
            this._CheckBox4 = new System.Windows.Forms.CheckBox();
            this.helpProvider1 = new System.Windows.Forms.HelpProvider();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this._TabPageAccessArea.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorPanel)).BeginInit();
            this.SuspendLayout();
            // 
            // _LabelInstructions
            // 
            resources.ApplyResources(this._LabelInstructions, "_LabelInstructions");
            this.helpProvider1.SetHelpKeyword(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelInstructions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelInstructions.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelInstructions, resources.GetString("_LabelInstructions.HelpString"));
            this.helpProvider1.SetShowHelp(this._LabelInstructions, ((bool)(resources.GetObject("_LabelInstructions.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelInstructions, resources.GetString("_LabelInstructions.ToolTip"));
            // 
            // _LabelImage
            // 
            resources.ApplyResources(this._LabelImage, "_LabelImage");
            this.helpProvider1.SetHelpKeyword(this._LabelImage, resources.GetString("_LabelImage.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelImage, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelImage.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelImage, resources.GetString("_LabelImage.HelpString"));
            this.helpProvider1.SetShowHelp(this._LabelImage, ((bool)(resources.GetObject("_LabelImage.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelImage, resources.GetString("_LabelImage.ToolTip"));
            // 
            // _TabControlActions
            // 
            resources.ApplyResources(this._TabControlActions, "_TabControlActions");
            this._TabControlActions.Controls.Add(this._TabPageAccessArea);
            this.helpProvider1.SetHelpKeyword(this._TabControlActions, resources.GetString("_TabControlActions.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabControlActions, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabControlActions.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._TabControlActions, resources.GetString("_TabControlActions.HelpString"));
            this.helpProvider1.SetShowHelp(this._TabControlActions, ((bool)(resources.GetObject("_TabControlActions.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabControlActions, resources.GetString("_TabControlActions.ToolTip"));
            this._TabControlActions.Controls.SetChildIndex(this._TabPageAccessArea, 0);
            this._TabControlActions.Controls.SetChildIndex(this._TabPageStatus, 0);
            // 
            // _TabPageStatus
            // 
            resources.ApplyResources(this._TabPageStatus, "_TabPageStatus");
            this._TabPageStatus.Controls.Add(this._Label4);
            this._TabPageStatus.Controls.Add(this._CheckBox4);
            this._TabPageStatus.Controls.Add(this._Label2);
            this._TabPageStatus.Controls.Add(this._Label1);
            this._TabPageStatus.Controls.Add(this._CheckBox3);
            this._TabPageStatus.Controls.Add(this._CheckBox2);
            this._TabPageStatus.Controls.Add(this._CheckBox1);
            this._TabPageStatus.Controls.Add(this._Label3);
            this._TabPageStatus.Controls.Add(this._LabelAreaStatus);
            this._TabPageStatus.Controls.Add(this._TextBoxOccupancyCountSpecial);
            this._TabPageStatus.Controls.Add(this._TextBoxOccupancyCountStandard);
            this._TabPageStatus.Controls.Add(this._LabelOccupancyCountSpecial);
            this._TabPageStatus.Controls.Add(this._LabelPanel);
            this._TabPageStatus.Controls.Add(this._ComboBoxPanel);
            this._TabPageStatus.Controls.Add(this._LabelOccupancyCountStandard);
            this.helpProvider1.SetHelpKeyword(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageStatus.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._TabPageStatus, resources.GetString("_TabPageStatus.HelpString"));
            this.helpProvider1.SetShowHelp(this._TabPageStatus, ((bool)(resources.GetObject("_TabPageStatus.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageStatus, resources.GetString("_TabPageStatus.ToolTip"));
            this._TabPageStatus.Controls.SetChildIndex(this._LabelOccupancyCountStandard, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._ComboBoxPanel, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelPanel, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._ButtonUpdateStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelOccupancyCountSpecial, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._TextBoxOccupancyCountStandard, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._TextBoxOccupancyCountSpecial, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._LabelAreaStatus, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._Label3, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._CheckBox1, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._CheckBox2, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._CheckBox3, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._Label1, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._Label2, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._CheckBox4, 0);
            this._TabPageStatus.Controls.SetChildIndex(this._Label4, 0);
            // 
            // _ButtonUpdateStatus
            // 
            resources.ApplyResources(this._ButtonUpdateStatus, "_ButtonUpdateStatus");
            this.helpProvider1.SetHelpKeyword(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonUpdateStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonUpdateStatus.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.HelpString"));
            this.helpProvider1.SetShowHelp(this._ButtonUpdateStatus, ((bool)(resources.GetObject("_ButtonUpdateStatus.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ButtonUpdateStatus, resources.GetString("_ButtonUpdateStatus.ToolTip"));
            // 
            // _ButtonClose
            // 
            resources.ApplyResources(this._ButtonClose, "_ButtonClose");
            this.helpProvider1.SetHelpKeyword(this._ButtonClose, resources.GetString("_ButtonClose.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ButtonClose, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ButtonClose.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._ButtonClose, resources.GetString("_ButtonClose.HelpString"));
            this.helpProvider1.SetShowHelp(this._ButtonClose, ((bool)(resources.GetObject("_ButtonClose.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ButtonClose, resources.GetString("_ButtonClose.ToolTip"));
            // 
            // _TabPageAccessArea
            // 
            resources.ApplyResources(this._TabPageAccessArea, "_TabPageAccessArea");
            this._TabPageAccessArea.BackColor = System.Drawing.Color.White;
            this._TabPageAccessArea.Controls.Add(this._ActionModifyAccessArea);
            this._TabPageAccessArea.Controls.Add(this._LabelAccessAreaName);
            this._TabPageAccessArea.Controls.Add(this._LabelName);
            this.helpProvider1.SetHelpKeyword(this._TabPageAccessArea, resources.GetString("_TabPageAccessArea.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TabPageAccessArea, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TabPageAccessArea.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._TabPageAccessArea, resources.GetString("_TabPageAccessArea.HelpString"));
            this._TabPageAccessArea.Name = "_TabPageAccessArea";
            this.helpProvider1.SetShowHelp(this._TabPageAccessArea, ((bool)(resources.GetObject("_TabPageAccessArea.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TabPageAccessArea, resources.GetString("_TabPageAccessArea.ToolTip"));
            // 
            // _ActionModifyAccessArea
            // 
            this._ActionModifyAccessArea.AccessAreaCommand = -1;
            resources.ApplyResources(this._ActionModifyAccessArea, "_ActionModifyAccessArea");
            this._ActionModifyAccessArea.EnableAutoResize = false;
            this.helpProvider1.SetHelpKeyword(this._ActionModifyAccessArea, resources.GetString("_ActionModifyAccessArea.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ActionModifyAccessArea, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ActionModifyAccessArea.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._ActionModifyAccessArea, resources.GetString("_ActionModifyAccessArea.HelpString"));
            this._ActionModifyAccessArea.Name = "_ActionModifyAccessArea";
            this._ActionModifyAccessArea.OccupancyCount = 0;
            this._ActionModifyAccessArea.SelectedValue = null;
            this._ActionModifyAccessArea.ShowExecuteButton = true;
            this.helpProvider1.SetShowHelp(this._ActionModifyAccessArea, ((bool)(resources.GetObject("_ActionModifyAccessArea.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ActionModifyAccessArea, resources.GetString("_ActionModifyAccessArea.ToolTip"));
            // 
            // _LabelAccessAreaName
            // 
            resources.ApplyResources(this._LabelAccessAreaName, "_LabelAccessAreaName");
            this.helpProvider1.SetHelpKeyword(this._LabelAccessAreaName, resources.GetString("_LabelAccessAreaName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAccessAreaName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAccessAreaName.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelAccessAreaName, resources.GetString("_LabelAccessAreaName.HelpString"));
            this._LabelAccessAreaName.Name = "_LabelAccessAreaName";
            this.helpProvider1.SetShowHelp(this._LabelAccessAreaName, ((bool)(resources.GetObject("_LabelAccessAreaName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelAccessAreaName, resources.GetString("_LabelAccessAreaName.ToolTip"));
            this._LabelAccessAreaName.UseMnemonic = false;
            // 
            // _LabelName
            // 
            resources.ApplyResources(this._LabelName, "_LabelName");
            this.helpProvider1.SetHelpKeyword(this._LabelName, resources.GetString("_LabelName.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelName, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelName.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelName, resources.GetString("_LabelName.HelpString"));
            this._LabelName.Name = "_LabelName";
            this.helpProvider1.SetShowHelp(this._LabelName, ((bool)(resources.GetObject("_LabelName.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelName, resources.GetString("_LabelName.ToolTip"));
            // 
            // _LabelPanel
            // 
            resources.ApplyResources(this._LabelPanel, "_LabelPanel");
            this.helpProvider1.SetHelpKeyword(this._LabelPanel, resources.GetString("_LabelPanel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelPanel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelPanel.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelPanel, resources.GetString("_LabelPanel.HelpString"));
            this._LabelPanel.Name = "_LabelPanel";
            this.helpProvider1.SetShowHelp(this._LabelPanel, ((bool)(resources.GetObject("_LabelPanel.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelPanel, resources.GetString("_LabelPanel.ToolTip"));
            // 
            // _ComboBoxPanel
            // 
            resources.ApplyResources(this._ComboBoxPanel, "_ComboBoxPanel");
            this._ComboBoxPanel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this._ComboBoxPanel.FormattingEnabled = true;
            this.helpProvider1.SetHelpKeyword(this._ComboBoxPanel, resources.GetString("_ComboBoxPanel.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._ComboBoxPanel, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_ComboBoxPanel.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._ComboBoxPanel, resources.GetString("_ComboBoxPanel.HelpString"));
            this._ComboBoxPanel.Name = "_ComboBoxPanel";
            this.helpProvider1.SetShowHelp(this._ComboBoxPanel, ((bool)(resources.GetObject("_ComboBoxPanel.ShowHelp"))));
            this._ToolTip.SetToolTip(this._ComboBoxPanel, resources.GetString("_ComboBoxPanel.ToolTip"));
            this._ComboBoxPanel.SelectedIndexChanged += new System.EventHandler(this._ComboBoxPanel_SelectedIndexChanged);
            // 
            // _LabelOccupancyCountStandard
            // 
            resources.ApplyResources(this._LabelOccupancyCountStandard, "_LabelOccupancyCountStandard");
            this.helpProvider1.SetHelpKeyword(this._LabelOccupancyCountStandard, resources.GetString("_LabelOccupancyCountStandard.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelOccupancyCountStandard, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOccupancyCountStandard.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelOccupancyCountStandard, resources.GetString("_LabelOccupancyCountStandard.HelpString"));
            this._LabelOccupancyCountStandard.Name = "_LabelOccupancyCountStandard";
            this.helpProvider1.SetShowHelp(this._LabelOccupancyCountStandard, ((bool)(resources.GetObject("_LabelOccupancyCountStandard.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelOccupancyCountStandard, resources.GetString("_LabelOccupancyCountStandard.ToolTip"));
            // 
            // _LabelOccupancyCountSpecial
            // 
            resources.ApplyResources(this._LabelOccupancyCountSpecial, "_LabelOccupancyCountSpecial");
            this.helpProvider1.SetHelpKeyword(this._LabelOccupancyCountSpecial, resources.GetString("_LabelOccupancyCountSpecial.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelOccupancyCountSpecial, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelOccupancyCountSpecial.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelOccupancyCountSpecial, resources.GetString("_LabelOccupancyCountSpecial.HelpString"));
            this._LabelOccupancyCountSpecial.Name = "_LabelOccupancyCountSpecial";
            this.helpProvider1.SetShowHelp(this._LabelOccupancyCountSpecial, ((bool)(resources.GetObject("_LabelOccupancyCountSpecial.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelOccupancyCountSpecial, resources.GetString("_LabelOccupancyCountSpecial.ToolTip"));
            // 
            // _TextBoxOccupancyCountStandard
            // 
            resources.ApplyResources(this._TextBoxOccupancyCountStandard, "_TextBoxOccupancyCountStandard");
            this.helpProvider1.SetHelpKeyword(this._TextBoxOccupancyCountStandard, resources.GetString("_TextBoxOccupancyCountStandard.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxOccupancyCountStandard, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxOccupancyCountStandard.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._TextBoxOccupancyCountStandard, resources.GetString("_TextBoxOccupancyCountStandard.HelpString"));
            this._TextBoxOccupancyCountStandard.Name = "_TextBoxOccupancyCountStandard";
            this._TextBoxOccupancyCountStandard.ReadOnly = true;
            this.helpProvider1.SetShowHelp(this._TextBoxOccupancyCountStandard, ((bool)(resources.GetObject("_TextBoxOccupancyCountStandard.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxOccupancyCountStandard, resources.GetString("_TextBoxOccupancyCountStandard.ToolTip"));
            // 
            // _TextBoxOccupancyCountSpecial
            // 
            resources.ApplyResources(this._TextBoxOccupancyCountSpecial, "_TextBoxOccupancyCountSpecial");
            this.helpProvider1.SetHelpKeyword(this._TextBoxOccupancyCountSpecial, resources.GetString("_TextBoxOccupancyCountSpecial.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._TextBoxOccupancyCountSpecial, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_TextBoxOccupancyCountSpecial.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._TextBoxOccupancyCountSpecial, resources.GetString("_TextBoxOccupancyCountSpecial.HelpString"));
            this._TextBoxOccupancyCountSpecial.Name = "_TextBoxOccupancyCountSpecial";
            this._TextBoxOccupancyCountSpecial.ReadOnly = true;
            this.helpProvider1.SetShowHelp(this._TextBoxOccupancyCountSpecial, ((bool)(resources.GetObject("_TextBoxOccupancyCountSpecial.ShowHelp"))));
            this._ToolTip.SetToolTip(this._TextBoxOccupancyCountSpecial, resources.GetString("_TextBoxOccupancyCountSpecial.ToolTip"));
            // 
            // _LabelAreaStatus
            // 
            resources.ApplyResources(this._LabelAreaStatus, "_LabelAreaStatus");
            this.helpProvider1.SetHelpKeyword(this._LabelAreaStatus, resources.GetString("_LabelAreaStatus.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._LabelAreaStatus, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_LabelAreaStatus.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._LabelAreaStatus, resources.GetString("_LabelAreaStatus.HelpString"));
            this._LabelAreaStatus.Name = "_LabelAreaStatus";
            this.helpProvider1.SetShowHelp(this._LabelAreaStatus, ((bool)(resources.GetObject("_LabelAreaStatus.ShowHelp"))));
            this._ToolTip.SetToolTip(this._LabelAreaStatus, resources.GetString("_LabelAreaStatus.ToolTip"));
            // 
            // _CustomValidatorPanel
            // 
            this._CustomValidatorPanel.ControlToValidate = this._ComboBoxPanel;
            resources.ApplyResources(this._CustomValidatorPanel, "_CustomValidatorPanel");
            this._CustomValidatorPanel.Validating += new TelmeVan.CustomValidation.CustomValidator.ValidatingEventHandler(this._CustomValidatorPanel_Validating);
            // 
            // _Label2
            // 
            resources.ApplyResources(this._Label2, "_Label2");
            this.helpProvider1.SetHelpKeyword(this._Label2, resources.GetString("_Label2.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._Label2, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_Label2.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._Label2, resources.GetString("_Label2.HelpString"));
            this._Label2.Name = "_Label2";
            this.helpProvider1.SetShowHelp(this._Label2, ((bool)(resources.GetObject("_Label2.ShowHelp"))));
            this._ToolTip.SetToolTip(this._Label2, resources.GetString("_Label2.ToolTip"));
            // 
            // _Label1
            // 
            resources.ApplyResources(this._Label1, "_Label1");
            this.helpProvider1.SetHelpKeyword(this._Label1, resources.GetString("_Label1.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._Label1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_Label1.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._Label1, resources.GetString("_Label1.HelpString"));
            this._Label1.Name = "_Label1";
            this.helpProvider1.SetShowHelp(this._Label1, ((bool)(resources.GetObject("_Label1.ShowHelp"))));
            this._ToolTip.SetToolTip(this._Label1, resources.GetString("_Label1.ToolTip"));
            // 
            // _CheckBox3
            // 
            resources.ApplyResources(this._CheckBox3, "_CheckBox3");
            this.helpProvider1.SetHelpKeyword(this._CheckBox3, resources.GetString("_CheckBox3.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBox3, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBox3.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._CheckBox3, resources.GetString("_CheckBox3.HelpString"));
            this._CheckBox3.Name = "_CheckBox3";
            this.helpProvider1.SetShowHelp(this._CheckBox3, ((bool)(resources.GetObject("_CheckBox3.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBox3, resources.GetString("_CheckBox3.ToolTip"));
            // 
            // _CheckBox2
            // 
            resources.ApplyResources(this._CheckBox2, "_CheckBox2");
            this.helpProvider1.SetHelpKeyword(this._CheckBox2, resources.GetString("_CheckBox2.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBox2, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBox2.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._CheckBox2, resources.GetString("_CheckBox2.HelpString"));
            this._CheckBox2.Name = "_CheckBox2";
            this.helpProvider1.SetShowHelp(this._CheckBox2, ((bool)(resources.GetObject("_CheckBox2.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBox2, resources.GetString("_CheckBox2.ToolTip"));
            // 
            // _CheckBox1
            // 
            resources.ApplyResources(this._CheckBox1, "_CheckBox1");
            this.helpProvider1.SetHelpKeyword(this._CheckBox1, resources.GetString("_CheckBox1.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBox1, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBox1.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._CheckBox1, resources.GetString("_CheckBox1.HelpString"));
            this._CheckBox1.Name = "_CheckBox1";
            this.helpProvider1.SetShowHelp(this._CheckBox1, ((bool)(resources.GetObject("_CheckBox1.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBox1, resources.GetString("_CheckBox1.ToolTip"));
            // 
            // _Label3
            // 
            resources.ApplyResources(this._Label3, "_Label3");
            this.helpProvider1.SetHelpKeyword(this._Label3, resources.GetString("_Label3.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._Label3, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_Label3.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._Label3, resources.GetString("_Label3.HelpString"));
            this._Label3.Name = "_Label3";
            this.helpProvider1.SetShowHelp(this._Label3, ((bool)(resources.GetObject("_Label3.ShowHelp"))));
            this._ToolTip.SetToolTip(this._Label3, resources.GetString("_Label3.ToolTip"));
            // 
            // _Label4
            // 
            resources.ApplyResources(this._Label4, "_Label4");
            this.helpProvider1.SetHelpKeyword(this._Label4, resources.GetString("_Label4.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._Label4, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_Label4.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._Label4, resources.GetString("_Label4.HelpString"));
            this._Label4.Name = "_Label4";
            this.helpProvider1.SetShowHelp(this._Label4, ((bool)(resources.GetObject("_Label4.ShowHelp"))));
            this._ToolTip.SetToolTip(this._Label4, resources.GetString("_Label4.ToolTip"));
            // 
            // _CheckBox4
            // 
            resources.ApplyResources(this._CheckBox4, "_CheckBox4");
            this.helpProvider1.SetHelpKeyword(this._CheckBox4, resources.GetString("_CheckBox4.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this._CheckBox4, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_CheckBox4.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this._CheckBox4, resources.GetString("_CheckBox4.HelpString"));
            this._CheckBox4.Name = "_CheckBox4";
            this.helpProvider1.SetShowHelp(this._CheckBox4, ((bool)(resources.GetObject("_CheckBox4.ShowHelp"))));
            this._ToolTip.SetToolTip(this._CheckBox4, resources.GetString("_CheckBox4.ToolTip"));
            // 
            // helpProvider1
            // 
            resources.ApplyResources(this.helpProvider1, "helpProvider1");
            // 
            // AccessAreaActions
            // 
            resources.ApplyResources(this, "$this");
            this.helpProvider1.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this.helpProvider1.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this.helpProvider1.SetHelpString(this, resources.GetString("$this.HelpString"));
            this.Name = "AccessAreaActions";
            this.helpProvider1.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            this._TabPageStatus.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this._TabPageAccessArea.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._CustomValidatorPanel)).EndInit();
            this.ResumeLayout(false);

        }

		#endregion

		/// <summary>
		/// Bit values of the area status map; the zero member is matched by the comparison against
		/// RequireMultiOccupancy rather than by masking.
		/// </summary>
		[Flags]
		private enum AreaStatusFlag : int
		{
			MultiOccupancyNotEnabled = 0x00000000, //0
			Enabled					 = 0x00000001, //1
			RequireMultiOccupancy	 = 0x00000002, //2
            NotConfigured            = 0x00000080  //128

		}
    }
}
