/*
 * Runs actions on one controller (SCP) and shows its status. The constructor builds the controls,
 * registers the reset and set-time buttons with the base class's execute buttons, and moves the
 * status tab after the controller tab. For status, the base class calls the overrides: the filter
 * accepts only ID reports for this panel, the request asks this controller for status, and each
 * accepted report's text is shown. Both buttons go through ExecuteCommand, which wraps the call in
 * the base class's prepare, finalize and error steps.
 */
using System;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.Data;
using TelmeVan.Extensions;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// Actions dialog of a controller (SCP): resets it or sets its clock, and shows the ID report
    /// the controller answers a status request with.
    /// </summary>
    [System.ComponentModel.Localizable(false)]
    public class SCPActions : HardwareStatusBase
    {
        private SCP _scp;
        private TabPage _tabPageController;
        private Label _labelName;
        private Label _labelNameController;
        private Button _buttonReset;
        private Button _buttonSetTime;
        private TextBox _textBoxStatus;

        public SCPActions(SCP scp, IMainFormAccessMethods methods) : base(methods)
        {
            // This must run before the two buttons are added to _ExecuteButtons and their Click
            // handlers are attached, because it is what creates the buttons.
            InitializeComponent();

            _scp = scp;
            _ExecuteButtons.Add(_buttonReset);
            _ExecuteButtons.Add(_buttonSetTime);

            // The status tab goes after the controller tab.
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            _TabControlActions.TabPages.Add(_TabPageStatus);
            _buttonReset.Click += _ButtonReset_Click;
            _buttonSetTime.Click += _ButtonSetTime_Click;
        }

        protected override void SetActionImageIndex()
        {
            _LabelImage.ImageIndex = _scp.DefaultIcon;
        }

        protected override void LoadControls()
        {
            try
            {
                _labelNameController.Text = _scp.Name;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                var exUI = new AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                // The exception is always traced, but the wrapped exception is rethrown only when
                // the handler returns true. Otherwise the name label keeps its previous text.
                if (AppContext.One.ExHandler.Handle(exUI)) throw exUI;
            }
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filter = new AccessHardwareStatusFilterSpec();
            filter.AddReplyType(MercurySCPReplyType.MercSCPReplyIDReport);
            filter.AddPanelID((short)_scp.SCP_ID);
            return filter;
        }

        protected override void IssueHardwareStatusRequest()
        {
            _Asi.StatusRequestScpId(Convert.ToInt16(_scp.SCP_ID));
        }

        protected override bool ValidReportType(MercurySCPReplyType replyType)
        {
            // This accepts the same single reply type that the request filter asks for.
            return replyType == MercurySCPReplyType.MercSCPReplyIDReport;
        }

        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {
            _textBoxStatus.Text = report.ToString();
        }

        private void ExecuteCommand(Func<short, bool> command)
        {
            try
            {
                PrepareCommandExecution();
                // The command gets the controller id as a short, and its bool result goes to
                // FinalizeCommandExecution. An exception from the prepare step, the conversion or
                // the command itself ends in the catch block.
                FinalizeCommandExecution(command(Convert.ToInt16(_scp.SCP_ID)));
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                HandleCommandExecutionError();
            }
        }

        private void _ButtonReset_Click(object sender, EventArgs e)
        {
            // _ResultHandler is passed so that the command's later reply is handled by the base
            // class.
            ExecuteCommand(scpId => _Asi.ScpResetPanelCommand(scpId, _ResultHandler));
        }

        private void _ButtonSetTime_Click(object sender, EventArgs e)
        {
            ExecuteCommand(scpId => _Asi.ScpSetPanelTimeCommand(scpId, _ResultHandler));
        }

        /// <summary>
        /// Creates the controls, applies localized resources by control name, and adds the
        /// controller tab to the tab control; the constructor then moves the status tab after it.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SCPActions));
            _tabPageController = new TabPage { Name = "_tabPageController" };
            _labelName = new Label { Name = "_labelName" };
            _labelNameController = new Label { Name = "_labelNameController", UseMnemonic = false };
            _buttonReset = new Button { Name = "_buttonReset" };
            _buttonSetTime = new Button { Name = "_buttonSetTime" };
            _textBoxStatus = new TextBox { Name = "_textBoxStatus", Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical };
            SuspendLayout();
            resources.ApplyResources(_tabPageController, "_tabPageController");
            resources.ApplyResources(_labelName, "_labelName");
            resources.ApplyResources(_labelNameController, "_labelNameController");
            resources.ApplyResources(_buttonReset, "_buttonReset");
            resources.ApplyResources(_buttonSetTime, "_buttonSetTime");
            resources.ApplyResources(_textBoxStatus, "_textBoxStatus");
            _tabPageController.Controls.AddRange(new Control[] { _labelName, _labelNameController, _buttonReset, _buttonSetTime });
            _TabPageStatus.Controls.Add(_textBoxStatus);
            _TabControlActions.TabPages.Add(_tabPageController);
            resources.ApplyResources(this, "$this");
            Name = "SCPActions";
            ResumeLayout(false);
        }
    }
}
