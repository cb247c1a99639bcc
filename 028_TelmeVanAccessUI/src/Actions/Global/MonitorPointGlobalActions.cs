/*
 * Masks or unmasks every monitor point in a global monitor-point group when the user clicks the
 * execute button. The click path looks up the group's members in the system database and groups
 * their indices by controller (SCP) id. It then records a user action transaction and sends one
 * global mask command through _Asi, whose result is passed to the base-class finalize step. The
 * status tab is removed at construction, and status reports that reach CanUnsubscribe are stored
 * and counted rather than displayed.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.ReplyClasses;
using TelmeVan.Access.Eventing.Filters.Spec;
using TelmeVan.Access.Eventing.HardwareStatusing;
using TelmeVan.AccessUI.Objects.Global;
using TelmeVan.Common.Security;
using TelmeVan.Extensions;
using TelmeVan.Premisys;

namespace TelmeVan.AccessUI.Actions.Global
{
    public class MonitorPointGlobalActions : MonitorPointActions
    {
        #region Private Members

        private MonitorPointGlobal _MonitorPointGlobal;
        /// <summary>
        /// Running total of the Count of each status report seen in CanUnsubscribe, compared
        /// against _StatusesRequested.
        /// </summary>
        private short _StatusesReceived;
        private short _StatusesRequested;
        /// <summary>
        /// Every monitor-point status report passed to CanUnsubscribe, kept in arrival order.
        /// </summary>
        private readonly List<SCPReplySrMonitorPoint> _MonitorPointGroupReports;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.HelpProvider _helpProvider;

        #endregion
        #region Public Methods

        [Localizable(false)]
        public MonitorPointGlobalActions(MonitorPointGlobal monitorPointGlobal,
            IMainFormAccessMethods methods)
            : base(methods)
        {
            // InitializeComponent must run first because it creates _helpProvider, which the last
            // step of this constructor configures.
            this.InitializeComponent();

            this._MonitorPointGlobal = monitorPointGlobal;
            this._MonitorPointGroupReports = new List<SCPReplySrMonitorPoint>();

            _ExecuteButtons.Add(this._actionMaskControlMonitorPoint.ButtonExecute);

            // With the status tab removed, the panel offers only the mask action.
            _TabControlActions.TabPages.Remove(_TabPageStatus);
            this._actionMaskControlMonitorPoint.ButtonExecute.Click += new
                EventHandler(this._ButtonExecute_Click);

            // The help file is resolved per UI culture, so culture en-US gives
            // StartupPath\en-US\IDentiHelp.chm.
            this._helpProvider.HelpNamespace = string.Format("{0}\\{1}\\{2}",
                Application.StartupPath, System.Threading.Thread.CurrentThread.CurrentUICulture.Name, "IDentiHelp.chm");
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Returns the command's success flag; any exception propagates to _ButtonExecute_Click.
        /// </summary>
        private bool ExecuteMaskMonitorPoint()
        {
            var monitorPointsToAffect = GetControllerMonitorPointsToAffect();

            // Mask 0 logs transaction code 2 and mask 1 logs code 1; any other value logs nothing
            // but still sends the command below.
            switch (this._actionMaskControlMonitorPoint.Mask)
            {
                case 0:
                    AccessBO.SendUserActionTransaction(monitorPointsToAffect,
                        (short)2,
                        MercurySCPTransSrcType.Onboard_Controller, null, "");
                    break;
                case 1:
                    AccessBO.SendUserActionTransaction(monitorPointsToAffect,
                        (short)1,
                        MercurySCPTransSrcType.Onboard_Controller, null, "");
                    break;
            }

            // Convert.ToBoolean maps 0 to false and any nonzero mask to true, so the two cases
            // above send unmask and mask.
            var result = this._Asi.MaskMonitorGlobalSetCommand(monitorPointsToAffect,
                Convert.ToBoolean(this._actionMaskControlMonitorPoint.Mask),
                this._ResultHandler);

            return result;
        }

        /// <summary>
        /// Builds a map from controller id to the monitor-point indices on that controller, for the
        /// points in this group. For example, points (SCP 3, index 5), (SCP 3, index 7) and (SCP 4,
        /// index 0) give {3: [5, 7], 4: [0]}. No matching points gives an empty map.
        /// </summary>
        private Dictionary<short, List<short>> GetControllerMonitorPointsToAffect()
        {

            Dictionary<short, List<short>> monitorPointsAffect = new Dictionary<short, List<short>>();

            // The query is deferred, so it must be enumerated inside this using block, before the
            // data context is disposed.
            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                var monitorPoints = dataContext.MonitorPoints;
                var globalGroupPoints = dataContext.GlobalGroupPoints;

                // Keeps monitor points whose ID equals a group-point ID in this group's namespace
                // and node.
                var monitorPoint = monitorPoints.Join(globalGroupPoints, monitorpoints => monitorpoints.MonitorPoint_ID,
                                       globalPoints => globalPoints.GlobalGroupPoint_ID,
                                       (monitorpoints, globalPoints) => new { monitorpoints, globalPoints })
                                       .Where(@t =>
                                           @t.globalPoints.NameSpace_ID == _MonitorPointGlobal.NameSpaceID &&
                                               @t.globalPoints.GlobalGroup_ID == this._MonitorPointGlobal.Node_ID)
                                               .Select(t => t.monitorpoints);

                foreach (var selectedFrom in monitorPoint)
                {
                    // Reading .Value on these nullable columns throws if a matched row has no SCP
                    // id or index.
                    if (monitorPointsAffect.ContainsKey(selectedFrom.SCP_ID.Value))
                    {
                        monitorPointsAffect[selectedFrom.SCP_ID.Value].Add((short)(selectedFrom.Mercury_MonitorPoint_Index.Value));
                    }
                    else
                    {
                        List<short> monitorPointNodes = new List<short>();
                        monitorPointNodes.Add((short)(selectedFrom.Mercury_MonitorPoint_Index.Value));
                        monitorPointsAffect.Add(selectedFrom.SCP_ID.Value, monitorPointNodes);
                    }
                }
            }
            return monitorPointsAffect;
        }

        protected override void SetActionImageIndex()
        {
            this._LabelImage.ImageIndex = this._MonitorPointGlobal.DefaultIcon;
        }

        protected override AccessHardwareStatusFilterSpec BuildHardwareStatusRequestFilter()
        {
            var filterSpec = new AccessHardwareStatusFilterSpec();
            filterSpec.AddPanelID(-1); // we use -1 here because this is a "global" reader request
            return filterSpec;
        }

        protected override void IssueHardwareStatusRequest()
        {
        }

        protected override void LoadControls()
        {
            try
            {
                this._labelNameMonitorPoint.Text = this._MonitorPointGlobal.Name;
            }
            catch (TelmeVan.Data.IDDataException ex)
            {
                // The exception is rethrown only when the global handler asks for it.
                if (AppContext.One.ExHandler.Handle(ex))
                    throw;
            }
            catch (Exception ex)
            {
                ex.WriteToTrace();
                // Other failures are traced, then wrapped in an AccessUIException carrying the
                // load-failure message.
                var ide = new Data.AccessUIException(Constant.ExceptionFailAccessBoActionLoad, ex);
                if (AppContext.One.ExHandler.Handle(ide))
                    throw ide;
            }
        }
        /// <summary>
        /// Tells the base class whether it can stop listening. Each report is stored and its Count
        /// is added to the total. The method returns true only when the event client is available
        /// and the total has reached _StatusesRequested.
        /// </summary>
        protected override bool CanUnsubscribe(MercurySCPReplyType replyType, SCPReplyStatusReportBase report)
        {
            var report2 = (SCPReplySrMonitorPoint)report;
            _MonitorPointGroupReports.Add(report2);
            this._StatusesReceived += report2.Count;
            if (this._Asi.EventClient.IsAvailable == false || this._StatusesReceived < this._StatusesRequested)
                return false;

            return true;
        }

        protected override void HandleHardwareStatusReport(SCPReplyStatusReportBase report)
        {

        }

        /// <summary>
        /// Runs prepare, execute and finalize in that order. Any exception goes to the global
        /// handler and then to HandleCommandExecutionError, and is not rethrown.
        /// </summary>
        private void _ButtonExecute_Click(object sender, EventArgs e)
        {
            try
            {
                this.PrepareCommandExecution();
                bool success = this.ExecuteMaskMonitorPoint();
                this.FinalizeCommandExecution(success);
            }
            catch (Exception ex)
            {
                AppContext.One.ExHandler.Handle(ex);
                this.HandleCommandExecutionError();
            }
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MonitorPointGlobalActions));
            this._helpProvider = new System.Windows.Forms.HelpProvider();
            this._TabControlActions.SuspendLayout();
            this._TabPageStatus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).BeginInit();
            this.SuspendLayout();
            // 
            // _labelNameMonitorPoint
            // 
            resources.ApplyResources(this._labelNameMonitorPoint, "_labelNameMonitorPoint");
            this._helpProvider.SetHelpKeyword(this._labelNameMonitorPoint, resources.GetString("_labelNameMonitorPoint.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelNameMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelNameMonitorPoint.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._labelNameMonitorPoint, resources.GetString("_labelNameMonitorPoint.HelpString"));
            this._helpProvider.SetShowHelp(this._labelNameMonitorPoint, ((bool)(resources.GetObject("_labelNameMonitorPoint.ShowHelp"))));
            this._ToolTip.SetToolTip(this._labelNameMonitorPoint, resources.GetString("_labelNameMonitorPoint.ToolTip"));
            // 
            // _labelInput
            // 
            resources.ApplyResources(this._labelInput, "_labelInput");
            this._helpProvider.SetHelpKeyword(this._labelInput, resources.GetString("_labelInput.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelInput, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelInput.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._labelInput, resources.GetString("_labelInput.HelpString"));
            this._helpProvider.SetShowHelp(this._labelInput, ((bool)(resources.GetObject("_labelInput.ShowHelp"))));
            this._ToolTip.SetToolTip(this._labelInput, resources.GetString("_labelInput.ToolTip"));
            // 
            // _actionMaskControlMonitorPoint
            // 
            resources.ApplyResources(this._actionMaskControlMonitorPoint, "_actionMaskControlMonitorPoint");
            this._helpProvider.SetHelpKeyword(this._actionMaskControlMonitorPoint, resources.GetString("_actionMaskControlMonitorPoint.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._actionMaskControlMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_actionMaskControlMonitorPoint.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._actionMaskControlMonitorPoint, resources.GetString("_actionMaskControlMonitorPoint.HelpString"));
            this._helpProvider.SetShowHelp(this._actionMaskControlMonitorPoint, ((bool)(resources.GetObject("_actionMaskControlMonitorPoint.ShowHelp"))));
            this._ToolTip.SetToolTip(this._actionMaskControlMonitorPoint, resources.GetString("_actionMaskControlMonitorPoint.ToolTip"));
            // 
            // _labelInputMonitorPoint
            // 
            resources.ApplyResources(this._labelInputMonitorPoint, "_labelInputMonitorPoint");
            this._helpProvider.SetHelpKeyword(this._labelInputMonitorPoint, resources.GetString("_labelInputMonitorPoint.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this._labelInputMonitorPoint, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("_labelInputMonitorPoint.HelpNavigator"))));
            this._helpProvider.SetHelpString(this._labelInputMonitorPoint, resources.GetString("_labelInputMonitorPoint.HelpString"));
            this._helpProvider.SetShowHelp(this._labelInputMonitorPoint, ((bool)(resources.GetObject("_labelInputMonitorPoint.ShowHelp"))));
            this._ToolTip.SetToolTip(this._labelInputMonitorPoint, resources.GetString("_labelInputMonitorPoint.ToolTip"));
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
            // _helpProvider
            // 
            resources.ApplyResources(this._helpProvider, "_helpProvider");
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this._helpProvider.SetHelpKeyword(this, resources.GetString("$this.HelpKeyword"));
            this._helpProvider.SetHelpNavigator(this, ((System.Windows.Forms.HelpNavigator)(resources.GetObject("$this.HelpNavigator"))));
            this._helpProvider.SetHelpString(this, resources.GetString("$this.HelpString"));
            this.Name = "MonitorPointGlobalActions";
            this._helpProvider.SetShowHelp(this, ((bool)(resources.GetObject("$this.ShowHelp"))));
            this._ToolTip.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this._TabControlActions.ResumeLayout(false);
            this._TabPageStatus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this._FormValidator)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
